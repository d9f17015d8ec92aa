''' <summary>
''' Exposes the opt-out and upgrade flags held in the application's My.Settings through the contract
''' interface, together with saving and upgrading those settings.
''' </summary>
Friend Class NativeSettings
    Implements Obdedex.BuildingBlocks.Tracking.Contract.IHoldNativeSettings

    Public Property OptedOut As Boolean Implements Obdedex.BuildingBlocks.Tracking.Contract.IHoldNativeOptOutSettings.OptedOut
        Get
            Return My.Settings.OptedOut
        End Get
        Set(ByVal value As Boolean)
            ' Changes only the in-memory setting; the change persists once Save is called.
            My.Settings.OptedOut = value
        End Set
    End Property

    Public Property UpgradeNecessary As Boolean Implements Obdedex.BuildingBlocks.Tracking.Contract.IHoldNativeSettings.UpgradeNecessary
        Get
            Return My.Settings.UpgradeNecessary
        End Get
        Set(ByVal value As Boolean)
            My.Settings.UpgradeNecessary = value
        End Set
    End Property

    Public Sub Save() Implements Obdedex.BuildingBlocks.Tracking.Contract.IHoldNativeSettings.Save
        My.Settings.Save()
    End Sub

    Public Sub Upgrade() Implements Obdedex.BuildingBlocks.Tracking.Contract.IHoldNativeSettings.Upgrade
        ' Copies setting values from the previously installed version of the application; nothing
        ' here clears UpgradeNecessary afterwards.
        My.Settings.Upgrade()
    End Sub
End Class
