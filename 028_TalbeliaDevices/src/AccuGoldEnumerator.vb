' Lists the Accu-Gold units attached through the FTDI driver. GetDeviceList asks the driver for a
' device count, fills an array of that size with device info nodes, and hands it to
' FilterDeviceList. The query runs inside PotentialDeadlockAction.Run. Any exception that reaches
' the catch is logged, and the caller gets whatever list was built, which is empty unless
' filtering finished.
Imports System.Collections.ObjectModel
Imports FTD2XX_NET

Namespace Digitizer
Public Class AccuGoldEnumerator
    Implements IDeviceEnumerator

    Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger()

    Public Function GetDeviceList() As ReadOnlyCollection(Of DeviceEnumeratorItem) Implements IDeviceEnumerator.GetDeviceList

        Dim result As New List(Of DeviceEnumeratorItem)
        Try
            PotentialDeadlockAction.Run(
                Sub()
                    Dim ftdiDevice = New FTDI()
                    Dim numDevices As UInteger = Nothing

                    ftdiDevice.GetNumberOfDevices(numDevices)
                    ' The upper bound is the count minus one, so the array has exactly one slot
                    ' per reported device.
                    Dim deviceList(numDevices - 1) As FTDI.FT_DEVICE_INFO_NODE

                    Dim statusCode As FTDI.FT_STATUS = ftdiDevice.GetDeviceList(deviceList)

                    If statusCode <> FTDI.FT_STATUS.FT_OK Then
                        Throw New DigitizerFactoryException("Could not get device list.")
                    End If

                    ' The result is assigned to the captured outer variable, so the filtered list
                    ' survives past the lambda.
                    result = FilterDeviceList(deviceList)
                End Sub)

        Catch ex As Exception
            Log.InfoException("Device query failed!", ex)
        End Try
        Return New ReadOnlyCollection(Of DeviceEnumeratorItem)(result)
    End Function

    Private Function FilterDeviceList(internalDeviceList() As FTDI.FT_DEVICE_INFO_NODE) As List(Of DeviceEnumeratorItem)
        Dim result As New List(Of DeviceEnumeratorItem)
        For Each deviceItem In internalDeviceList
            ' Nothing entries are skipped. Contains is a case-sensitive match on the driver's
            ' description text.
            If deviceItem IsNot Nothing AndAlso deviceItem.Description.Contains("Accu-Gold") Then
                Dim item As New DeviceEnumeratorItem
                item.Description = deviceItem.Description
                item.Serial = deviceItem.SerialNumber
                item.DeviceIndex = deviceItem.ID
                ' The device is treated as open when the driver's opened flag bit is set in Flags.
                item.IsOpen = (deviceItem.Flags And FTD2XX_NET.FTDI.FT_FLAGS.FT_FLAGS_OPENED) > 0
                result.Add(item)
            End If
        Next
        Return result

    End Function
End Class
End Namespace
