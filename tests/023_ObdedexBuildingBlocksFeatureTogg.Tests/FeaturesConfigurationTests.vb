Imports Obdedex.BuildingBlocks.FeatureToggle
Imports Xunit

Public Class FeaturesConfigurationTests

    ''' <summary>
    ''' The toggle's state comes from the registry wrapper, asked with a key path and a value name.
    ''' </summary>
    Private Class DevMode
        Inherits RegistryKeyFeatureToggleBase

        Public Sub New(registry As IRegistryWrapper)
            MyBase.New("HKEY_CURRENT_USER\SOFTWARE\Talbelia\AccuGold3", "DevMode", registry)
        End Sub
    End Class

    Private Class BlueTheme
        Inherits AlwaysOnFeatureToggleBase
    End Class

    Private Class Beta
        Inherits AlwaysOffFeatureToggleBase
    End Class

    Private Class Unconfigured
        Inherits AlwaysOnFeatureToggleBase
    End Class

    ''' <summary>
    ''' The composite resolves both parts through the configuration it receives, so the test
    ''' registers both parts in that same configuration.
    ''' </summary>
    Private Class BlueThemeInDevMode
        Inherits CompositeFeatureToggleDecoratorBase(Of BlueTheme, DevMode)

        Public Sub New(config As IFeaturesConfiguration)
            MyBase.New(config)
        End Sub
    End Class

    Private Class Registry
        Implements IRegistryWrapper

        Public Property DevModeSet As Boolean

        Public Function IsRegistryKeySet(registryKeyAddress As String, registryKeyValueName As String) As Boolean Implements IRegistryWrapper.IsRegistryKeySet
            ' Ignores the key path and answers true only for the DevMode value name, and only
            ' while DevModeSet is on.
            Return DevModeSet AndAlso registryKeyValueName = "DevMode"
        End Function
    End Class

    <Fact>
    Public Sub ConfiguredTogglesAnswerTheirStateAndAnUnconfiguredOneIsOff()
        Dim config As IFeaturesConfiguration = New FeaturesConfiguration()
        config.Configure(New BlueTheme())
        config.Configure(New Beta())

        Assert.True(config.IsSet(Of BlueTheme)())
        Assert.False(config.IsSet(Of Beta)())
        ' A toggle type never passed to Configure answers false, even though its class is
        ' always-on.
        Assert.False(config.IsSet(Of Unconfigured)())
        ' The non-generic overload takes the toggle's Type and gives the same answer.
        Assert.True(config.IsSet(GetType(BlueTheme)))
    End Sub

    <Fact>
    Public Sub CompositeIsOnOnlyWhileBothPartsAreOnAndTheRegistryIsReadEachTime()
        Dim registry As New Registry()
        Dim config As IFeaturesConfiguration = New FeaturesConfiguration()
        config.Configure(New DevMode(registry))
        config.Configure(New BlueTheme())
        ' The composite is given the very configuration it is registered into.
        config.Configure(New BlueThemeInDevMode(config))

        Assert.False(config.IsSet(Of BlueThemeInDevMode)())
        ' Changing the fake after configuration changes the answer, so the registry is read on
        ' each IsSet call rather than at Configure time.
        registry.DevModeSet = True
        Assert.True(config.IsSet(Of BlueThemeInDevMode)())
    End Sub

    <Fact>
    Public Sub ASecondToggleOfTheSameTypeIsRejected()
        Dim config As New FeaturesConfiguration()
        config.Configure(New BlueTheme())
        ' Toggles are keyed by their type, so a second instance of the same class is refused with
        ' ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() config.Configure(New BlueTheme()))
    End Sub
End Class
