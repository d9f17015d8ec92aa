Imports System.Globalization
Imports System.Text
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values

''' <summary>
''' Writes the waves of a measurement as separated text, one time and one value column per wave
''' (the altered wave, e.g. the bandwidth-filtered one, where the wave has one), with a header
''' row of labels and units. Conversion runs on a pool thread; the result arrives through
''' ExportFinished or ExportFailed.
''' </summary>
Public Class MeasurementAlternativeWavesToSeparatedText
	Private ReadOnly _separator As String

	Public Event ExportFinished As EventHandler(Of String)
	Public Event ExportFailed As EventHandler(Of Exception)

	Public Sub New(separator As String)
		_separator = separator
	End Sub

	Public Sub ConvertAsync(measurement As SingleMeasurement)
		Task.Run(Sub()
					 Dim text As String
					 Try
						 text = Convert(measurement)
					 Catch ex As Exception
						 RaiseEvent ExportFailed(Me, ex)
						 Return
					 End Try
					 RaiseEvent ExportFinished(Me, text)
				 End Sub)
	End Sub

	Friend Function Convert(measurement As SingleMeasurement) As String
		Dim culture = CultureInfo.CurrentCulture
		Dim columns As New List(Of (Header As String, Values As Double()))
		For Each item In measurement.MeasurementItemCollection
			Dim value = TryCast(item.Result, ValueOfWave)
			If value Is Nothing OrElse value.Data Is Nothing Then Continue For
			Dim samples As Single(), startTime As Double, interval As Double
			If value.AlteredWave IsNot Nothing Then
				samples = value.AlteredWave.Wave : startTime = value.AlteredWave.StartTime : interval = value.AlteredWave.SampleInterval
			Else
				samples = value.Data.Wave : startTime = value.Data.StartTime : interval = value.Data.SampleInterval
			End If
			If samples Is Nothing Then Continue For
			Dim label = item.IdentifierTriple.ItemType.LabelResource.Label & " " & item.IdentifierTriple.SensorType.LabelResource.Label
			columns.Add(("Time [s]", Enumerable.Range(0, samples.Length).Select(Function(i) startTime + i * interval).ToArray()))
			columns.Add((label & " [" & value.Unit.Symbol & "]", samples.Select(Function(s) CDbl(s)).ToArray()))
		Next

		Dim text As New StringBuilder
		text.AppendLine(String.Join(_separator, columns.Select(Function(c) c.Header)))
		Dim rows = If(columns.Count = 0, 0, columns.Max(Function(c) c.Values.Length))
		For row = 0 To rows - 1
			Dim r = row
			text.AppendLine(String.Join(_separator, columns.Select(Function(c) If(r < c.Values.Length, c.Values(r).ToString(culture), String.Empty))))
		Next
		Return text.ToString()
	End Function
End Class
