' Plain class, not a MessageBase, asking to show item type and value pairs in manual settings,
' exposed read-only through IReadOnlyList.
Imports System.Collections.Generic
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Messages
Public Class ViewSettingsInManualSettingsMessage
    Public Sub New(settings As IReadOnlyList(Of (ItemType, ValueBase)))
        Me.Settings = settings
    End Sub

    Public ReadOnly Settings As IReadOnlyList(Of (ItemType, ValueBase))
End Class
End Namespace
