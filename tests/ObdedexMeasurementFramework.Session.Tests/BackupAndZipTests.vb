Imports System.IO
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Zip
Imports Xunit

Public Class BackupAndZipTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder for each test instance, removed with its contents in Dispose.
    ''' </summary>
    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "BackupTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Kept so Dispose can put the variable back, even when it was unset.
    ''' </summary>
    Private ReadOnly _dataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")

    Public Sub New()
        ' The folder is created before the variable points to it.
        Directory.CreateDirectory(_directory)
        ' Under Mono the local application data folder (the backup folder's root) follows XDG_DATA_HOME.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", _directory)
    End Sub

    <Fact>
    Public Sub FinishedMeasurementsAreBackedUpAndRestoredInTheirOrderAfterARestart()
        Dim session As New MeasurementSession()
        Dim saver As New BackupAutoSaver(session)
        ' Shows the backup folder lies under the test folder, so the backups stay inside it.
        Assert.StartsWith(_directory, saver.BackupDirectory)
        Dim doses = {"0.0101", "0.0202", "0.0303", "0.0404"}
        For Each dose In doses
            Dim measurement As New SingleMeasurement()
            measurement.MeasurementItemCollection.Add(New MeasurementItem(New ValueOfString(dose), TestTypes.Item(0)))
            session.Measurements.Items.Add(measurement)
            ' The saver that wrote them does not count earlier finished measurements: the count
            ' stays 0 until a new saver looks.
            Assert.Equal(0, saver.HowManyFilesAreThereThatCouldBeBackups())
            ' Call lets a method of a New expression stand as a statement; finishing the
            ' measurement is what produces the backup the restarted saver finds.
            Call New MeasurementManipulator(measurement).SetState(MeasurementState.Finished)
        Next

        ' The program ended without a clean exit: the next start finds the backups.
        Dim restartedSession As New MeasurementSession()
        Dim restarted As New BackupAutoSaver(restartedSession)
        ' The saver of the restarted session finds one backup for each finished measurement.
        Assert.Equal(doses.Length, restarted.HowManyFilesAreThereThatCouldBeBackups())
        Dim restored = restarted.GetAndAppendOldMeasurementsToSession()
        ' Restored in the order the measurements finished, and appended to the session in that
        ' same order.
        Assert.Equal(doses, restored.Select(Function(m) CStr(m.MeasurementItemCollection(TestTypes.Item(0)).Result.Data)))
        Assert.Equal(restored, restartedSession.Measurements.Items)
        ' Backups that have been restored no longer count.
        Assert.Equal(0, restarted.HowManyFilesAreThereThatCouldBeBackups())

        ' A clean exit sets an empty session, which removes the saver's own backups.
        restarted.Session = New MeasurementSession()
        Assert.Empty(Directory.GetFiles(restarted.BackupDirectory))
    End Sub

    <Fact>
    Public Sub ZipWrittenToAStreamReadsBackAndExtracts()
        Dim source = Path.Combine(_directory, "logs")
        Directory.CreateDirectory(Path.Combine(source, "old"))
        File.WriteAllText(Path.Combine(source, "old", "a.log"), "first")
        Dim archive = Path.Combine(_directory, "logs.zip")
        ' Disposed in reverse order, so the zip writes its contents before the file stream closes.
        Using stream = File.Create(archive), zip As New ZipFile(stream)
            zip.AddDirectory(source)
            zip.AddEntry("system_info.txt", "info")
        End Using

        Using zip = ZipFile.Read(New FileStream(archive, FileMode.Open))
            ' Names are relative to the added folder and use forward slashes; they are sorted
            ' because entry order is not asserted.
            Assert.Equal({"old/a.log", "system_info.txt"}, zip.Entries.Select(Function(e) e.FileName).OrderBy(Function(n) n).ToArray())
            Dim content As New MemoryStream()
            zip.Item("system_info.txt").Extract(content)
            Assert.Equal("info", Text.Encoding.UTF8.GetString(content.ToArray()))
            Dim target = Path.Combine(_directory, "out")
            zip.ExtractAll(target, True)
            Assert.Equal("first", File.ReadAllText(Path.Combine(target, "old", "a.log")))
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Setting Nothing removes the variable when it was unset before.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", _dataHome)
        If Directory.Exists(_directory) Then Directory.Delete(_directory, True)
    End Sub

End Class
