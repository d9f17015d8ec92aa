Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

''' <summary>
''' The device types of the AccuGold line.
''' </summary>
Public NotInheritable Class DeviceTypes

    ''' <summary>
    ''' Shared fields initialise in declaration order, so the manager stays above the device types
    ''' whose labels it resolves.
    ''' </summary>
    Private Shared ReadOnly _labelsResourceManager As New LabelResourceManager(GetType(DeviceTypes))

    ''' <summary>
    ''' The AccuGold digitizer, whichever way it is connected.
    ''' </summary>
    Public Shared ReadOnly AccuGoldUsbDevice As New DeviceType(New Guid("EC64BBC8-B9F1-4426-AD56-F75689A894F2"), _labelsResourceManager.LabelResource("AccuGoldDevice"))

    Private Sub New()
    End Sub

End Class
