Imports System.IO
Imports System.IO.Abstractions

''' <summary>
''' The loader reads its file from the application data folder; under Mono that folder follows
''' XDG_CONFIG_HOME, which each test points at a temporary folder of its own.
''' </summary>
Public Class TriggerSettingsTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder per test class instance; the GUID in "N" format keeps the name unique. xUnit
    ''' creates a new instance for each test, so each test gets its own folder.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "agtrig-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Captured during field initialization, before the constructor overwrites the variable, so
    ''' Dispose can restore it. If it was Nothing, restoring removes the variable again.
    ''' </summary>
    Private ReadOnly _oldConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        Directory.CreateDirectory(_folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _oldConfigHome)
        ' The recursive delete also removes the settings file a test wrote.
        Directory.Delete(_folder, True)
    End Sub

    <Fact>
    Public Sub LoadedSettingsOverrideOnlyTheValuesTheFileGives()
        Dim loader As New TriggerSettingsConfigurationLoader(New FileSystem())
        ' The test creates the settings folder itself before it writes the file.
        Directory.CreateDirectory(Path.GetDirectoryName(loader.ConfigurationFilePath))
        File.WriteAllText(loader.ConfigurationFilePath, "{ ""IonChamber"": { ""StandardTrigger"": { ""StartTriggerThreshold"": 123.5 } }, ""Unknown"": {} }")
        Dim defaults = New DefaultTriggerSettingsMapFactory().Create()
        Dim defaultStop = defaults.GetTriggerSettings(TriggerSource.IonChamber, TriggerLevel.Standard).StopThreshold

        Assert.True(loader.CanLoad())
        Dim loaded = loader.Load()
        ' The update merges the loaded settings into the defaults: the file's 123.5 replaces the
        ' start threshold, and every value the file does not give keeps its default.
        Dim updated = TriggerSettingsMapUpdater.Update(defaults, loaded)

        Dim settings = updated.GetTriggerSettings(TriggerSource.IonChamber, TriggerLevel.Standard)
        Assert.Equal(123.5, settings.StartThreshold)
        Assert.Equal(defaultStop, settings.StopThreshold)
        ' Single requires exactly one loaded entry, the ion chamber's, and it must carry the
        ' chamber input as its trigger channel.
        Assert.Equal(DigitizerInput.Chamber, loaded.Single().TriggerChannel)
    End Sub

    <Fact>
    Public Sub WithoutAFileTheLoaderCannotLoadAndTheDefaultsStay()
        Dim loader As New TriggerSettingsConfigurationLoader(New FileSystem())

        Assert.False(loader.CanLoad())
        ' Without a file, Load must throw the loader's own exception rather than return empty
        ' settings.
        Assert.Throws(Of TriggerSettingsConfigurationLoaderException)(Function() loader.Load())
        Assert.Equal(419, New DefaultTriggerSettingsMapFactory().Create().GetTriggerSettings(TriggerSource.DoseDiode, TriggerLevel.Standard).StartThreshold)
    End Sub

    <Fact>
    Public Sub ABrokenFileIsReportedAsALoaderError()
        Dim loader As New TriggerSettingsConfigurationLoader(New FileSystem())
        Directory.CreateDirectory(Path.GetDirectoryName(loader.ConfigurationFilePath))
        File.WriteAllText(loader.ConfigurationFilePath, "{ not json")

        ' Malformed JSON must also surface as the loader's exception, not as a parser exception.
        Assert.Throws(Of TriggerSettingsConfigurationLoaderException)(Function() loader.Load())
    End Sub

End Class
