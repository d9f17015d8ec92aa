' Builds the info list for a device dashboard panel. Four fixed item and sensor pairs are looked
' up once in the measurement items and converted by the base class, so the values reflect the
' collection at construction time.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace ViewModels.AppMenu
    Public Class DeviceDashboardAGDMViewModel
        Inherits DeviceDashboardDeviceViewModelBase

        Public Sub New(messenger As IMessenger, items As MeasurementItemCollection)
            MyBase.New(messenger)
            ' The order here is the display order. The first two items are read from the Digitizer
            ' sensor and the last two from the System sensor.
            Dim includes = New List(Of (ItemType, SensorType)) From
            {
                (Devices.AccuGold.Definitions.ItemTypes.SensorID, Devices.AccuGold.Definitions.Sensors.Digitizer),
                (Devices.AccuGold.Definitions.ItemTypes.FirmwareVersion, Devices.AccuGold.Definitions.Sensors.Digitizer),
                (Devices.AccuGold.Definitions.ItemTypes.ProfileLibraryVersion, Devices.AccuGold.Definitions.Sensors.System),
                (Devices.AccuGold.Definitions.ItemTypes.EngineVersion, Devices.AccuGold.Definitions.Sensors.System)
            }
            Me.InfoItems = FilterAndConvert(items, includes)
        End Sub

    End Class
End Namespace
