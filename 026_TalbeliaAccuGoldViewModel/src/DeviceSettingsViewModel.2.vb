' A view model for device settings whose only member, the NMEA message list, currently returns
' Nothing to any binding.
Imports Obdedex.LogWrapper
Imports Talbelia.Devices
Imports Talbelia.Devices.Symphony2
Imports Talbelia.Devices.AG900
Imports Obdedex.MeasurementFramework
Imports GalaSoft.MvvmLight

Public Class DeviceSettingsViewModel
    Inherits ViewModelBase

    Public ReadOnly Property AvailableNMEAMessages As List(Of String)
        Get
            Return Nothing
        End Get
    End Property

End Class
