' Settings contracts: the native pair adds upgrade state and Save, while IHoldOptOutSettings
' exposes only the opt-out flag to its callers.
Namespace Contract
    Friend Interface IHoldNativeOptOutSettings
        Property OptedOut As Boolean
    End Interface

    Friend Interface IHoldNativeSettings
        Inherits IHoldNativeOptOutSettings
        Property UpgradeNecessary As Boolean
        Sub Save()
        Sub Upgrade()
    End Interface

    Friend Interface IHoldOptOutSettings
        Property OptedOut As Boolean
    End Interface
End Namespace
