Imports Talbelia.Devices.My
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

''' <summary>defines device type labels for AccuGold</summary>
Public NotInheritable Class DeviceTypes

    ''' <summary>
    ''' Shared fields initialise in declaration order, so this manager must stay above
    ''' AccuGoldDevice, whose label it resolves.
    ''' </summary>
    Private Shared ReadOnly LabelsResourcesManager As New LabelResourceManager(GetType(AccuGold.Definitions.DeviceTypes))

    Shared Sub New()
    End Sub


    ''' <summary>used within accugold code to indicate the accu gold device</summary>
    Public Shared ReadOnly AccuGoldDevice As DeviceType = _
    New DeviceType(New Guid("EC64BBC8-B9F1-4426-AD56-F75689A894F2"), LabelsResourcesManager.LabelResource("AccuGoldDevice"))

    ''' <summary>the same device type under the name the definitions give it</summary>
    Public Shared ReadOnly AccuGoldUsbDevice As DeviceType = AccuGoldDevice

End Class
