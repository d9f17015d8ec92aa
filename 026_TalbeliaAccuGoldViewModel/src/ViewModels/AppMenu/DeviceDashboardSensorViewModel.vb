' Provides the dashboard panel for one sensor, holding its serial and description taken from the
' measurement items at construction. Both values are exposed as named properties looked up in
' InfoItems. On a display-language change, this class raises change notifications for them
' alongside the base class's list refresh, and its own Cleanup removes its extra registration
' before the base one.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional

Namespace ViewModels.AppMenu
    Public Class DeviceDashboardSensorViewModel
        Inherits DeviceDashboardDeviceViewModelBase

        Public ReadOnly Property SensorDescription As AdditionalInfoItem
            Get
                ' The value is computed on each read from InfoItems, so it has no change
                ' notification of its own, and the language handler below raises it explicitly.
                Return Me.InfoItems.Where(Function(i) i.Item Is Devices.AccuGold.Definitions.ItemTypes.Description).FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property SensorSerial As AdditionalInfoItem
            Get
                Return Me.InfoItems.Where(Function(i) i.Item Is Devices.AccuGold.Definitions.ItemTypes.Serial).FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property IsSensorSerialAvailable As Boolean
            Get
                ' Returns false when the serial item was missing, because FilterAndConvert then
                ' stores an empty string, and also when the serial is blank.
                Return Not String.IsNullOrWhiteSpace(SensorSerial.Value)
            End Get
        End Property

        Public Sub New(messenger As IMessenger, items As MeasurementItemCollection, sensorType As SensorType)
            MyBase.New(messenger)
            Dim includes = New List(Of (ItemType, SensorType)) From
            {
                (Devices.AccuGold.Definitions.ItemTypes.Serial, sensorType),
                (Devices.AccuGold.Definitions.ItemTypes.Description, sensorType)
            }

            Me.InfoItems = FilterAndConvert(items, includes)
            ' Registered in addition to the base handler, so both run on the same message, with
            ' the base handler registered first.
            Me.MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)
        End Sub

        Private Sub OnDisplayLanguageChangedMessage(message As DisplayLanguageChangedMessage)
            RaisePropertyChanged(NameOf(SensorDescription))
            RaisePropertyChanged(NameOf(SensorSerial))
            RaisePropertyChanged(NameOf(IsSensorSerialAvailable))
        End Sub

        Public Overrides Sub Cleanup()
            Me.MessengerInstance.Unregister(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)
            MyBase.Cleanup()
        End Sub

    End Class
End Namespace
