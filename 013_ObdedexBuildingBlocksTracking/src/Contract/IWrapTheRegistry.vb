' Entry points into the current-user, local-machine and classes-root hives; open methods return
' Nothing for a missing key, while create returns a key.
Namespace Contract
    Friend Interface IWrapTheRegistry
        Function CurrentUserCreateSubkey(name As String) As IWrapARegistryKey
        Function CurrentUserOpenSubkey(name As String) As IWrapARegistryKey
        Function LocalMachineOpenSubkey(name As String) As IWrapARegistryKey
        Function ClassesRootOpenSubkey(name As String) As IWrapARegistryKey
    End Interface
End Namespace
