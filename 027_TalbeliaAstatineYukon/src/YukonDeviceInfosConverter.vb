''' <summary>
''' Turns a Yukon data dictionary into device information. It converts the dictionary to raw results
''' and feeds them through a MeasurementResultTranslator into a fresh SingleMeasurement. That
''' measurement's item collection is cleared first, so it holds only the translated items.
''' </summary>
Public NotInheritable Class YukonDeviceInfosConverter

    Private Sub New()

    End Sub

    Public Shared Function Convert(ByVal descriptors As YukonDataDictionary) As YukonDeviceInfos
        Return New YukonDeviceInfos(GetMeasurementItems(descriptors))
    End Function

    Private Shared Function GetMeasurementItems(ByVal yukonData As YukonDataDictionary) As Obdedex.MeasurementFramework.Measurement.MeasurementItemCollection
        Dim converter As New YukonDataToRawResultsConverter()
        Dim singleMeasurement As New Obdedex.MeasurementFramework.Measurement.SingleMeasurement()
        singleMeasurement.MeasurementItemCollection.Clear()
        Dim translator As New MeasurementResultTranslator(singleMeasurement)
        translator.UpdateResults(converter.Convert(yukonData))

        Return singleMeasurement.MeasurementItemCollection
    End Function
End Class
