' Guards the opt-out setting against redundant writes and runs a one-time settings upgrade when
' constructed.
Imports Obdedex.BuildingBlocks.Tracking.Contract

Class SettingsWrapper
    Implements IHoldOptOutSettings

    Private ReadOnly _settings As IHoldNativeSettings

    Public Property OptedOut As Boolean Implements IHoldOptOutSettings.OptedOut
        Get
            Return _settings.OptedOut
        End Get
        Set
            ' Skipping unchanged values avoids a Save on every assignment.
            If _settings.OptedOut = Value Then Return
            _settings.OptedOut = Value
            _settings.Save()
        End Set
    End Property

    Public Sub New(settings As IHoldNativeSettings)
        _settings = settings
        UpgradeIfNecessary()
    End Sub

    Private Sub UpgradeIfNecessary()
        ' Clearing the flag and saving after Upgrade stops later constructions from upgrading
        ' again.
        If not _settings.UpgradeNecessary then Return
        _settings.Upgrade()
        _settings.UpgradeNecessary = false
        _settings.Save()
    End Sub
End Class
