' Declares a contract returning a read-only list of device enumerator items.
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.Digitizer

Public Interface IDeviceEnumerator
    Function GetDeviceList() As ReadOnlyCollection(Of DeviceEnumeratorItem)
End Interface
