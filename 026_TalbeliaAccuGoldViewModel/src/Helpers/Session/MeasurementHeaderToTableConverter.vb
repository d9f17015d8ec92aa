' Builds a one-column cell table of three rows describing one measurement: its hierarchical index
' prefixed with "Measurement", its date and time, and its calibration. Convert fixes that row
' order by calling the helpers in sequence.
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.AccuGold.ViewModel.Header

Namespace Helpers.Session

    Public NotInheritable Class MeasurementHeaderToTableConverter

        ''' <summary>
        ''' The private constructor prevents instances; only the shared Convert is used.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Function Convert(measurement As SingleMeasurement) As ICellCollection
            Dim table As CellCollection = New CellCollection()
            Dim measurementHeader = New MeasurementHeader(measurement)

            AddIndexRow(table, measurement)
            AddTimestampRow(table, measurementHeader)
            AddCalibrationRow(table, measurementHeader)

            Return table
        End Function

        Private Shared Sub AddIndexRow(table As CellCollection, measurement As SingleMeasurement)
            ' The index text comes from the hierarchical-index converter, applied to the
            ' measurement's item collection with its other three arguments set to Nothing.
            Dim formatedIndex = (New MeasurementItemCollectionToHierarchicalIndexConverter).Convert(measurement.MeasurementItemCollection, Nothing, Nothing, Nothing)
            Dim indexRow As New List(Of Object) From {"Measurement " & formatedIndex}
            table.Add(indexRow)
        End Sub

        Private Shared Sub AddTimestampRow(table As CellCollection, measurementHeader As MeasurementHeader)
            Dim timeRow As New List(Of Object) From {measurementHeader.DateAndTime}
            table.Add(timeRow)
        End Sub

        Private Shared Sub AddCalibrationRow(table As CellCollection, measurementHeader As MeasurementHeader)
            Dim timeRow As New List(Of Object) From {measurementHeader.Calibration}
            table.Add(timeRow)
        End Sub

    End Class

End Namespace
