' Builds one feature configuration per instance and exposes a fixed set of yes/no feature flags to
' the rest of the view model. The constructor registers a registry-backed dev-mode toggle, plain
' always-on toggles, and composite toggles. Each composite is handed the same configuration, and
' its generic arguments pair an always-on toggle with the dev-mode toggle. Each public property
' asks the configuration whether one specific registered toggle type is set, so the answer depends
' on the type it names, not on the property's name. The nested toggle classes add no behaviour;
' their distinct types are the keys the configuration finds them by.
Imports Obdedex.BuildingBlocks.FeatureToggle

Public Class FeatureToggles
    Implements IFeatureToggles

    Private ReadOnly _registry As IRegistryWrapper
    Private ReadOnly _featuresConfig As IFeaturesConfiguration


    Public Sub New(registryWrapper As IRegistryWrapper)
        _registry = registryWrapper
        ' The configuration is created here rather than injected, so each instance owns its own
        ' set of registrations and only the registry wrapper comes from outside.
        _featuresConfig = New FeaturesConfiguration()

        ' Dev mode is read from the DevMode value under HKCU\SOFTWARE\Talbelia\AccuGold3 through the
        ' injected registry wrapper.
        _featuresConfig.Configure(New DevModeRegistryKeyFeatureToggle(
                                  "HKEY_CURRENT_USER\SOFTWARE\Talbelia\AccuGold3",
                                  "DevMode",
                                  _registry))
        _featuresConfig.Configure(New BlueThemeAlwaysOnFeatureToggle())
        ' Registered after both toggle types named in its generic arguments, and given the
        ' configuration that already holds them.
        _featuresConfig.Configure(New BlueThemeOnlyInDevModeFeatureToggle(_featuresConfig))

        _featuresConfig.Configure(New UsbKlondikeConnectionTypeAlwaysOnFeatureToggle())
        _featuresConfig.Configure(New LocalKlondikeConnectionTypeAlwaysOnFeatureToggle())
        _featuresConfig.Configure(New LocalKlondikeConnectionTypeInDevModeFeatureToggle(_featuresConfig))
        _featuresConfig.Configure(New UsbSimulatorConnectionTypeAlwaysOnFeatureToggle())
        _featuresConfig.Configure(New UsbSimulatorConnectionTypeInDevModeFeatureToggle(_featuresConfig))
    End Sub

    Public ReadOnly Property IsDevModeFeatureEnabled As Boolean Implements IFeatureToggles.IsDevModeFeatureEnabled
        Get
            ' Reflects the registry-backed toggle registered first in the constructor; the
            ' injected wrapper does the actual registry read.
            Return _featuresConfig.IsSet(Of DevModeRegistryKeyFeatureToggle)()
        End Get
    End Property

    Public ReadOnly Property IsBlueThemeFeatureEnabled As Boolean Implements IFeatureToggles.IsBlueThemeFeatureEnabled
        Get
            ' Asks for the composite type rather than the always-on blue theme toggle, so the
            ' result is whatever the composite reports over its always-on and dev-mode arguments.
            Return _featuresConfig.IsSet(Of BlueThemeOnlyInDevModeFeatureToggle)()
        End Get
    End Property

    Public ReadOnly Property IsUsbKlondikeConnectionFeatureEnabled As Boolean Implements IFeatureToggles.IsUsbKlondikeConnectionFeatureEnabled
        Get
            ' Reads the always-on toggle type, so the dev-mode registry value plays no part in
            ' this flag.
            Return _featuresConfig.IsSet(Of UsbKlondikeConnectionTypeAlwaysOnFeatureToggle)()
        End Get
    End Property

    Public ReadOnly Property IsLocalKlondikeConnectionFeatureEnabled As Boolean Implements IFeatureToggles.IsLocalKlondikeConnectionFeatureEnabled
        Get
            ' Asks for the composite type, not the always-on local connection toggle registered
            ' just before it.
            Return _featuresConfig.IsSet(Of LocalKlondikeConnectionTypeInDevModeFeatureToggle)()
        End Get
    End Property

    Public ReadOnly Property IsUsbSimulatorConnectionFeatureEnabled As Boolean Implements IFeatureToggles.IsUsbSimulatorConnectionFeatureEnabled
        Get
            ' Like the local connection flag, this reads the composite rather than the always-on
            ' simulator toggle.
            Return _featuresConfig.IsSet(Of UsbSimulatorConnectionTypeInDevModeFeatureToggle)()
        End Get
    End Property


    ''' <summary>
    ''' Public, unlike the other nested toggles, and the only one with constructor data: the
    ''' registry key path, value name and wrapper go straight to the registry-backed base.
    ''' </summary>
    Public Class DevModeRegistryKeyFeatureToggle
        Inherits RegistryKeyFeatureToggleBase

        Public Sub New(registryKeyAddress As String, registryKeyValueName As String, registryWrapper As IRegistryWrapper)
            MyBase.New(registryKeyAddress, registryKeyValueName, registryWrapper)
        End Sub
    End Class

    ''' <summary>
    ''' Has no members; its type alone identifies it in the configuration and as the first generic
    ''' argument of the blue theme composite.
    ''' </summary>
    Private Class BlueThemeAlwaysOnFeatureToggle
        Inherits AlwaysOnFeatureToggleBase
    End Class

    ''' <summary>
    ''' Its constructor only forwards the shared configuration to the generic composite base, which
    ''' is parameterised by the two toggle types it combines.
    ''' </summary>
    Private Class BlueThemeOnlyInDevModeFeatureToggle
        Inherits CompositeFeatureToggleDecoratorBase(Of BlueThemeAlwaysOnFeatureToggle, DevModeRegistryKeyFeatureToggle)

        Public Sub New(featuresConfiguration As IFeaturesConfiguration)
            MyBase.New(featuresConfiguration)
        End Sub
    End Class


    Private Class UsbKlondikeConnectionTypeAlwaysOnFeatureToggle
        Inherits AlwaysOnFeatureToggleBase
    End Class

    Private Class UsbKlondikeConnectionTypeInDevModeFeatureToggle
        Inherits CompositeFeatureToggleDecoratorBase(Of UsbKlondikeConnectionTypeAlwaysOnFeatureToggle, DevModeRegistryKeyFeatureToggle)

        Public Sub New(featuresConfiguration As IFeaturesConfiguration)
            MyBase.New(featuresConfiguration)
        End Sub
    End Class

    Private Class LocalKlondikeConnectionTypeAlwaysOnFeatureToggle
        Inherits AlwaysOnFeatureToggleBase
    End Class

    Private Class LocalKlondikeConnectionTypeInDevModeFeatureToggle
        Inherits CompositeFeatureToggleDecoratorBase(Of LocalKlondikeConnectionTypeAlwaysOnFeatureToggle, DevModeRegistryKeyFeatureToggle)

        Public Sub New(featuresConfiguration As IFeaturesConfiguration)
            MyBase.New(featuresConfiguration)
        End Sub
    End Class


    Private Class UsbSimulatorConnectionTypeAlwaysOnFeatureToggle
        Inherits AlwaysOnFeatureToggleBase
    End Class

    Private Class UsbSimulatorConnectionTypeInDevModeFeatureToggle
        Inherits CompositeFeatureToggleDecoratorBase(Of UsbSimulatorConnectionTypeAlwaysOnFeatureToggle, DevModeRegistryKeyFeatureToggle)

        Public Sub New(featuresConfiguration As IFeaturesConfiguration)
            MyBase.New(featuresConfiguration)
        End Sub
    End Class
End Class
