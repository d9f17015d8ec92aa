' Builds the small table of wave-export header rows that sits above the wave data in an Excel
' export. Convert creates one CellCollection and fills it with four rows, in order: trigger start
' index, trigger end index, wave sample count and filter setting. Each row has three cells: a
' label, an empty spacer cell, and the value. The filter row falls back to "-" when the
' measurement has no bandwidth filter item.
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers.Session.ExcelExport
    Public NotInheritable Class WaveResultsHeaderToTableConverter
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The caller works out the start/stop pair and the sample count beforehand, so this method
        ''' only formats values it is given; the measurement is read only for the filter row.
        ''' </summary>
        Public Shared Function Convert(startStopSampleIndex As Tuple(Of Integer, Integer), waveSampleCount As Integer, measurement As SingleMeasurement) As ICellCollection
            Dim table = New CellCollection()

            AddStartSampleIndexRow(startStopSampleIndex.Item1, table)
            AddStopSampleIndexRow(startStopSampleIndex.Item2, table)
            AddWaveSampleCountRow(waveSampleCount, table)
            AddFilterSettingRow(measurement, table)

            Return table
        End Function

        Private Shared Sub AddStartSampleIndexRow(startSampleIndex As Integer, table As CellCollection)
            Dim row = New List(Of Object)()
            row.Add("Trigger Start Sample Index")
            ' An empty middle cell keeps every value in the third column, so all four rows line
            ' up.
            row.Add("")
            row.Add(startSampleIndex)
            table.Add(row)
        End Sub

        Private Shared Sub AddStopSampleIndexRow(stopSampleIndex As Integer, table As CellCollection)
            Dim row = New List(Of Object)()
            row.Add("Trigger End Sample Index")
            row.Add("")
            row.Add(stopSampleIndex)
            table.Add(row)
        End Sub

        Private Shared Sub AddWaveSampleCountRow(waveSampleCount As Integer, table As CellCollection)
            Dim row = New List(Of Object)()
            row.Add("Wave Sample Count")
            row.Add("")
            row.Add(waveSampleCount)
            table.Add(row)
        End Sub

        Private Shared Sub AddFilterSettingRow(measurement As SingleMeasurement, table As CellCollection)
            ' "-" is the value written when the measurement carries no bandwidth filter item.
            Dim filterSetting As String = "-"

            If IsFilterSettingAvailable(measurement) Then
                ' Only the first filter item is used if there are several; the availability check
                ' above prevents First() from throwing on an empty sequence.
                Dim filterSettingItem = measurement.MeasurementItemCollection.Items(ItemTypes.WaveBandwidthFilterHertz).First()
                ' The raw data value gets the suffix "Hz" with no space, so a value of 1000 is
                ' written as "1000Hz".
                filterSetting = $"{filterSettingItem.Result.Data}Hz"
            End If

            Dim row = New List(Of Object)()
            row.Add("Filter Setting")
            row.Add("")
            row.Add(filterSetting)
            table.Add(row)
        End Sub

        Private Shared Function IsFilterSettingAvailable(measurement As SingleMeasurement) As Boolean
            Return measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.WaveBandwidthFilterHertz)
        End Function
    End Class
End Namespace
