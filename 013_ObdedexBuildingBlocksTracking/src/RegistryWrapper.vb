' Opens keys in the current-user, local-machine and classes-root hives through
' Microsoft.Win32.Registry. The open methods are read-only and wrap each result in a
' RegistryKeyWrapper that the caller must dispose. A missing key yields Nothing instead of a
' wrapper.
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Microsoft.Win32

Friend Class RegistryWrapper
    Implements IWrapTheRegistry

    Public Function CurrentUserOpenSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.CurrentUserOpenSubkey
        Dim key = Registry.CurrentUser.OpenSubKey(name)
        Return If(key Is Nothing, Nothing, New RegistryKeyWrapper(key))
    End Function

    Public Function CurrentUserCreateSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.CurrentUserCreateSubkey
        ' CreateSubKey opens an existing key or creates it as writable, so no null check comes
        ' before wrapping.
        Return New RegistryKeyWrapper(Registry.CurrentUser.CreateSubKey(name))
    End Function

    Public Function LocalMachineOpenSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.LocalMachineOpenSubkey
        Dim key = Registry.LocalMachine.OpenSubKey(name)
        Return If(key Is Nothing, Nothing, New RegistryKeyWrapper(key))
    End Function

    Public Function ClassesRootOpenSubkey(name As String) As IWrapARegistryKey Implements IWrapTheRegistry.ClassesRootOpenSubkey
        Dim key = Registry.ClassesRoot.OpenSubKey(name)
        Return If(key Is Nothing, Nothing, New RegistryKeyWrapper(key))
    End Function
End Class
