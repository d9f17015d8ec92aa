' Holds the measurement items describing a connected device; the parameterless constructor starts
' with an empty collection, and the other stores the given collection as is.
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Obdedex.MeasurementFramework.Measurement

Namespace Klondike
    Public Class KlondikeDeviceInfos

#Region "Properties"

        Public ReadOnly Property Infos As MeasurementItemCollection

#End Region

        Public Sub New()
            Me.Infos = New MeasurementItemCollection()
        End Sub

        Public Sub New(ByVal infos As MeasurementItemCollection)
            Me.Infos = infos
        End Sub

    End Class
End Namespace
