' Implements IDeviceEnumerator by returning a new, empty read-only device list on each call.
Imports Talbelia.Devices.Digitizer

Public Class EmptyDeviceEnumerator
  Implements IDeviceEnumerator

  Public Function GetDeviceList() As System.Collections.ObjectModel.ReadOnlyCollection(Of DeviceEnumeratorItem) _
      Implements IDeviceEnumerator.GetDeviceList

    Return New ObjectModel.ReadOnlyCollection(Of DeviceEnumeratorItem)(New List(Of DeviceEnumeratorItem))
  End Function
End Class
