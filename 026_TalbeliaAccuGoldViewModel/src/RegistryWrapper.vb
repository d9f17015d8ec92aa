' Reads a registry value as a Boolean. The result is False when the value is absent, because False
' is the default and CBool turns a missing key's Nothing into False.
Imports Obdedex.BuildingBlocks.FeatureToggle
Imports Microsoft.Win32

Public Class RegistryWrapper
    Implements IRegistryWrapper

    Public Function IsRegistryKeySet(registryKeyAddress As String, registryKeyValueName As String) As Boolean Implements IRegistryWrapper.IsRegistryKeySet
        Return CBool(Registry.GetValue(registryKeyAddress, registryKeyValueName, False))
    End Function
End Class
