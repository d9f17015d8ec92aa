' Serves as the shared base for dashboard panels that show a list of labelled device info values.
' Subclasses call FilterAndConvert in their constructor and assign the result to InfoItems. The
' base class listens for display-language changes and republishes the list so that bound views
' read it again. Cleanup must be called to drop the messenger registration.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional

Namespace ViewModels.AppMenu
    Public MustInherit Class DeviceDashboardDeviceViewModelBase
        Inherits ViewModelBase
        Implements IDeviceDashboardDeviceViewModel

        Private _infoItems As List(Of AdditionalInfoItem)

        Public Property InfoItems As List(Of AdditionalInfoItem) Implements IDeviceDashboardDeviceViewModel.InfoItems
            Get
                Return _infoItems
            End Get
            Set(value As List(Of AdditionalInfoItem))
                ' Raises PropertyChanged only when the new list differs from the stored one, and
                ' broadcasts no message.
                MyBase.Set(Of List(Of AdditionalInfoItem))("InfoItems", _infoItems, value, False)
            End Set
        End Property

        Protected Sub New(messenger As IMessenger)
            MyBase.New(messenger)
            Me.MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnNotifyDisplayLanguageChangedMessage)
        End Sub

        Private Sub OnNotifyDisplayLanguageChangedMessage(message As DisplayLanguageChangedMessage)
            ' A fresh list instance holding the same items is needed because Set ignores an equal
            ' value, and the new reference makes bindings refresh.
            Me.InfoItems = New List(Of AdditionalInfoItem)(_infoItems)
        End Sub

        ''' <summary>
        ''' Returns exactly one entry per include, in include order. A pair with no matching item
        ''' still yields an entry, carrying the sensor's label and an empty value.
        ''' </summary>
        Protected Shared Function FilterAndConvert(items As MeasurementItemCollection, includes As List(Of (ItemType, SensorType))) As List(Of AdditionalInfoItem)
            Dim values = New List(Of AdditionalInfoItem)

            For Each infoItem In includes
                Dim item = items.Items(infoItem.Item1, infoItem.Item2).FirstOrDefault()
                Dim itemValue As String = String.Empty
                If item IsNot Nothing Then
                    itemValue = TryCast(item.Result, ValueOfString).Data
                End If

                Dim infoItemInfo = New AdditionalInfoItem(infoItem.Item2.LabelResource.Label, infoItem.Item2, infoItem.Item1, itemValue)
                values.Add(infoItemInfo)
            Next

            Return values
        End Function

        Public Overrides Sub Cleanup()
            Me.MessengerInstance.Unregister(Of DisplayLanguageChangedMessage)(Me, AddressOf OnNotifyDisplayLanguageChangedMessage)
            MyBase.Cleanup()
        End Sub

    End Class
End Namespace
