' Builds a KlondikeDeviceInfos from a device's descriptor dictionary. The data is turned into raw
' results, and a MeasurementResultTranslator writes them into a fresh SingleMeasurement. That
' measurement's item collection becomes the device infos.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike
    Public NotInheritable Class KlondikeDeviceInfosConverter

#Region "Constructor"

        Private Sub New()

        End Sub

        Public Shared Function Convert(descriptors As KlondikeDataDictionary) As KlondikeDeviceInfos
            Return New KlondikeDeviceInfos(GetMeasurementItems(descriptors))
        End Function

#End Region

#Region "Private Methods"

        Private Shared Function GetMeasurementItems(klondikeData As KlondikeDataDictionary) As Obdedex.MeasurementFramework.Measurement.MeasurementItemCollection
            Dim _converter As KlondikeDataToRawResultsConverter = New KlondikeDataToRawResultsConverter()
            Dim _measurement As Obdedex.MeasurementFramework.Measurement.SingleMeasurement = New Obdedex.MeasurementFramework.Measurement.SingleMeasurement()

            ' Clearing first leaves only the items the translator adds, whatever the new
            ' measurement starts with.
            _measurement.MeasurementItemCollection.Clear()
            Dim _translator As Talbelia.Astatine.Klondike.MeasurementResultTranslator = New Talbelia.Astatine.Klondike.MeasurementResultTranslator(_measurement)
            _translator.UpdateResults(_converter.Convert(klondikeData))
            Return _measurement.MeasurementItemCollection
        End Function

#End Region

    End Class
End Namespace
