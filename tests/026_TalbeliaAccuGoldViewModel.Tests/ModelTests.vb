Imports System.IO
Imports System.IO.Abstractions
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Zip
Imports Talbelia.AccuGold.Journal
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.FileDialog
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.ViewModels.AppMenu
Imports Talbelia.Devices.AccuGold.Definitions
Imports Xunit

''' <summary>
''' The Model as the locator builds it (with the JournalAdapter on the same messenger), driven by
''' the messages the view models and device adapters send.
''' </summary>
<Collection("Journal workspace")>
Public Class ModelTests
    Implements IDisposable

    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "AccuGoldModel_" & Guid.NewGuid().ToString("N"))
    Private _sessionFile As String

    ''' <summary>
    ''' The share dialog's save dialog, closed here: the save after it keeps WPF's SaveFileDialog
    ''' in its state machine, whose PresentationFramework Mono does not have, so the test hands the
    ''' proposed name to the saver's own save step.
    ''' </summary>
    Private Class SaveDialog
        Implements ISaveFileDialog, ISaveFileDialogFactory
        Public Property Filter As String Implements ISaveFileDialog.Filter
        Public Property Title As String Implements ISaveFileDialog.Title
        Public Property FileName As String Implements ISaveFileDialog.FileName
        Public Function ShowDialog() As Boolean Implements ISaveFileDialog.ShowDialog
            Return False
        End Function
        Public Function Create() As ISaveFileDialog Implements ISaveFileDialogFactory.Create
            Return Me
        End Function
        Public Function Create(title As String, filter As String, defaultFileName As String) As ISaveFileDialog Implements ISaveFileDialogFactory.Create
            Me.Title = title
            Me.Filter = filter
            FileName = defaultFileName
            Return Me
        End Function
    End Class

    <Fact>
    Public Async Function NewSessionTakesAFinishedMeasurementIsSavedAndOpensAgain() As Task
        Dim messenger As New Messenger()
        Dim index As New JournalIndex(_directory, New FileSystem())
        Await index.Initialize()
        ' Journal sessions are saved in the journal workspace, which the program's own index creates.
        Directory.CreateDirectory(JournalDefinitions.JournalDefaultWorkspace)
        Dim journal As New JournalAdapter(messenger, index, New SessionLoaderWrapper())
        Dim model As New Model(New EmptyMeasurementDevice(), New FileSystem(), "", messenger, New InlineDispatcher())
        Dim finished As New List(Of SingleMeasurement)
        messenger.Register(Of NewMeasurementFinishedMessage)(Me, Sub(m) finished.Add(m.Content))

        messenger.Send(New StartNewJournalSessionMessage())
        Assert.NotNull(model.CurrentSession)
        _sessionFile = model.CurrentSession.FileName

        Dim measurement As New SingleMeasurement()
        Call New MeasurementManipulator(measurement).SetState(MeasurementState.Finished)
        ' Selecting the new measurement then asks WPF's CommandManager to requery its commands;
        ' PresentationCore does not exist under Mono, so only that last step may fail here.
        Dim selectionError = Record.Exception(Sub() messenger.Send(New CurrentMeasurementRenewed(measurement)))
        selectionError = If(selectionError?.InnerException, selectionError)
        Assert.True(selectionError Is Nothing OrElse TypeOf selectionError Is FileNotFoundException, If(selectionError?.ToString(), ""))
        Assert.Same(measurement, model.CurrentSession.Measurements.Items.Single())
        Assert.Same(measurement, finished.Single())

        ' A failed save is reported as a toast on the default messenger.
        Dim saveErrors As New List(Of String)
        Messenger.Default.Register(Of Messages.ShowToastMessage)(Me, Sub(m) saveErrors.Add(m.Content.Title))
        Dim listed As New ManualResetEventSlim()
        messenger.Register(Of UpdateJournalMessage)(Me, Sub(m) If m.Content.Any(Function(s) s.MeasurementCount = 1) Then listed.Set())
        Dim saved As New ManualResetEventSlim()
        messenger.Send(New ForceSaveCurrentJournalSessionSilentlyMessage(Sub() saved.Set()))
        Assert.True(saved.Wait(5000))
        Messenger.Default.Unregister(Me)
        Assert.True(File.Exists(_sessionFile), String.Join("; ", saveErrors))
        ' The saved session reaches the journal list with its measurement.
        Assert.True(listed.Wait(5000))

        ' The command line's session file is opened by a new Model.
        Dim reopened As New Model(New EmptyMeasurementDevice(), New FileSystem(), _sessionFile, New Messenger(), New InlineDispatcher())
        Assert.Equal(1, reopened.CurrentSession.Measurements.Items.Count)
    End Function

    <Fact>
    Public Sub SharedRawSessionHoldsTheRawDataOfItsMeasurement()
        ' The share dialog saves the Model's current session under the name its save dialog proposes.
        Directory.CreateDirectory(_directory)
        Dim rawFile = Path.Combine(_directory, "exposure.raw")
        File.WriteAllBytes(rawFile, {1, 2, 3})
        Dim measurement As New SingleMeasurement()
        Dim manipulator As New MeasurementManipulator(measurement)
        manipulator.GetOrCreateItemWithValue(ItemTypes.RawDataFileName, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfString(rawFile))
        manipulator.GetOrCreateItemWithValue(StandardItemTypes.MeasurementHierarchicalIndex, SensorType.Empty(), DeviceTypes.AccuGoldUsbDevice, New ValueOfString("1"))
        Dim session As New MeasurementSession()
        session.Measurements.Items.Add(measurement)
        session.SaveAs(New FileSystem(), Path.Combine(_directory, "run.agold3"), Nothing)
        Dim messenger As New Messenger()
        ' The session opened from its file, as the Model opens a file given on the command line.
        Dim model As New Model(New EmptyMeasurementDevice(), New FileSystem(), session.FileName, messenger, New InlineDispatcher())
        Dim dialog As New SaveDialog()

        Call New ShareRawSessionViewModel(messenger, New ProcessStarter(), dialog, New FileSystem()).SaveRawSessionCommand.Execute(Nothing)
        GetType(SessionSaver).GetMethod("SaveSession", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {New FileSystem(), model.CurrentSession, dialog.FileName})

        Assert.EndsWith("|*" & Path.GetExtension(dialog.FileName), dialog.Filter)
        Using zip = ZipFile.Read(dialog.FileName)
            Assert.Equal({"Info", "Measurements", "RawDataCollection/exposure1_exposure.raw"}, zip.Entries.Select(Function(e) e.FileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        End Using
    End Sub

    ''' <summary>
    ''' A session opened from a Yukon file, whose .agold3 copy was saved before, is saved into that
    ''' copy; the Yukon file stays as it is.
    ''' </summary>
    <Fact>
    Public Async Function SavingASessionOpenedFromAYukonFileLeavesThatFile() As Task
        Directory.CreateDirectory(_directory)
        Dim yukonFile = Path.Combine(_directory, "run.agx")
        File.WriteAllText(yukonFile, "{}")
        Dim converted = Path.Combine(_directory, "run.agold3")
        Call New MeasurementSession().SaveAs(New FileSystem(), converted, Nothing)
        Dim measurements As New MeasurementCollection()
        measurements.Items.Add(New SingleMeasurement())
        Dim session As New MeasurementSession(measurements, yukonFile)

        Assert.True(Await SessionSaver.SaveSessionOrCancelAsync(New FileSystem(), session))

        Assert.Equal("{}", File.ReadAllText(yukonFile))
        Assert.Equal(1, MeasurementSession.Open(converted).Measurements.Items.Count)
    End Function

    ''' <summary>A Yukon session file named with the extension in capitals, as Windows may keep it.</summary>
    <Fact>
    Public Sub YukonSessionFileWithAnUpperCaseExtensionOpens()
        Directory.CreateDirectory(_directory)
        Dim agx = Path.Combine(_directory, "RUN.AGX")
        File.WriteAllText(agx, "{""ExposureCollection"":{""1"":{""DgId"":7}}}")

        Dim model As New Model(New EmptyMeasurementDevice(), New FileSystem(), agx, New Messenger(), New InlineDispatcher())

        Assert.Equal(1, model.CurrentSession?.Measurements.Items.Count)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _sessionFile IsNot Nothing AndAlso File.Exists(_sessionFile) Then File.Delete(_sessionFile)
        If Directory.Exists(_directory) Then Directory.Delete(_directory, True)
        If Directory.Exists(JournalDefinitions.JournalDefaultWorkspace) AndAlso Not Directory.EnumerateFileSystemEntries(JournalDefinitions.JournalDefaultWorkspace).Any() Then
            Directory.Delete(JournalDefinitions.JournalDefaultWorkspace)
        End If
    End Sub
End Class
