' Reads a device serial on a background task and reports it only through the StateChanged event:
' success for a non-empty serial, failure otherwise. It uses the injected device when that is an
' open connection of the expected type; otherwise it opens a short-lived USB device for the one
' read and disposes it afterwards.
Imports Obdedex.MeasurementFramework.Device
Imports Talbelia.Devices
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer

Namespace Helpers
Public Class AGDMSerialReader
    Implements IReadTheSerialFromAGDM


    Private ReadOnly _device As MeasurementDevice
    Public Event StateChanged As EventHandler(Of AGDMSerialStateChangedEventArgs) Implements IReadTheSerialFromAGDM.StateChanged

    Public Sub New(ByVal device As MeasurementDevice)
        _device = device
    End Sub

    Public Sub ReadSerialAsync() Implements IReadTheSerialFromAGDM.ReadSerialAsync
        Task.Run(Sub()
                     Dim temporaryDevice As Boolean = False
                     Dim agDevice = TryCast(_device, AccuGoldDevice)
                     ' A null device, one of another type, or a closed connection all lead to the
                     ' temporary device.
                     If agDevice Is Nothing OrElse Not agDevice.ConnectionIsOpen Then
                         agDevice = New AccuGoldDevice(New DeviceInfo("USB"), New AgDigitizerFactory)
                         temporaryDevice = True
                     End If

                     Dim serial = TryToReadSerial(agDevice)

                     If temporaryDevice Then
                         agDevice.Dispose()
                         agDevice = Nothing
                     End If

                     ' Raised on the thread-pool thread, not the caller's thread.
                     RaiseStateChangedEvent(serial)
                 End Sub)

    End Sub

    ''' <summary>
    ''' Every exception is swallowed and yields an empty string, which RaiseStateChangedEvent turns
    ''' into the failure event.
    ''' </summary>
    Private Shared Function TryToReadSerial(device As AccuGoldDevice) As String
        Dim result As String = ""
        Try
            result = device.ReadAgdmSerial
            result = StripSeparator(result)
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Removes every hyphen, e.g. "12-34-56" becomes "123456".
    ''' </summary>
    Private Shared Function StripSeparator(serial As String) As String
        Return serial.Replace("-", String.Empty)
    End Function

    Private Sub RaiseStateChangedEvent(serial As String)
        If Not String.IsNullOrEmpty(serial) Then
            RaiseEvent StateChanged(Me, New AGDMSerialSuccessStateEventArgs(serial))
        Else
            RaiseEvent StateChanged(Me, New AGDMSerialFailStateEventArgs())
        End If
    End Sub

End Class
End Namespace
