' Builds Excel line charts from wave columns that an earlier export wrote into a worksheet.
' AddChart first has BuildWaveRanges read the three header rows and the sample rows of each
' non-empty data column into a (series name, sample range, colour) tuple. It then places one chart
' at the given top position. Current waves are routed to their own chart 10 points below it, and
' all other waves become series of the first chart. Both kinds of chart get the same line-chart
' formatting and a time-based category axis, and the two static dictionaries supply short sensor
' prefixes and per-wave colours.
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows.Media

''' <summary>
''' Add charts to sheets containing CU-Pie session result.
''' </summary>
<CLSCompliant(false)>
Public NotInheritable Class ExcelChartCreator

    ''' <summary>
    ''' Positions and sizes are in points, as ChartObjects.Add takes them; every chart shares this
    ''' left edge, width and height, and only its top position varies.
    ''' </summary>
    Private Const chartLeftPosition = 20R
    Private Const chartWidth = 500R
    Private Const chartHeight = 250R
    ''' <summary>
    ''' Keys are "sensor wave" header text; values are colours packed by VB's RGB as red + 256*green
    ''' + 65536*blue, the layout Excel's ForeColor.RGB expects, e.g. RGB(255, 140, 0) = 36095.
    ''' </summary>
    Private Shared ReadOnly _waveColors As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps full sensor names from the sensor header row to the short prefixes that start each
    ''' series name.
    ''' </summary>
    Private Shared ReadOnly _sensorLabels As Dictionary(Of String, String)

    <ExcludeFromCodeCoverage>
    Private Sub New()
        ' Make default constructor explicitly excluded from code coverage 
        ' since this class is not meant for instantiation.
    End Sub

    ''' <summary>
    ''' Runs once before the class is first used; Dictionary.Add throws on a repeated key, so each
    ''' key may be listed only once.
    ''' </summary>
    Shared Sub New()
        _waveColors = New Dictionary(Of String, Integer)()
        _sensorLabels = New Dictionary(Of String, String)()

        InitializeWaveColorsDictionary()
        InitializeSensorLabelsDictionary()
    End Sub

    Private Shared Sub InitializeWaveColorsDictionary()
        With _waveColors
            .Add("Multi-Sensor Dose Rate", RGB(53, 179, 202))
            .Add("Multi-Sensor kV", RGB(202, 53, 179))
            .Add("Ion Chamber Dose Rate", RGB(0, 0, 255))
            .Add("Dose Diode Dose Rate", RGB(255, 140, 0))
            .Add("mA Sensor Current", RGB(0, 0, 0))
            .Add("DAPCheck+ DAP Rate", RGB(51, 153, 102))
        End With
    End Sub

    Private Shared Sub InitializeSensorLabelsDictionary()
        With _sensorLabels
            .Add("Ion Chamber", "IC")
            .Add("Dose Diode", "DD")
            .Add("mA Sensor", "mA")
            .Add("Multi-Sensor", "AGMS")
            .Add("DAPCheck+", "DAPChk")
        End With
    End Sub

    ''' <summary>
    ''' startCell gives the column just left of the time column and the wave-name header row;
    ''' startStopSamples gives the first and last sample offsets to plot, converted to rows the same
    ''' way in BuildWaveRanges and FormatAxes.
    ''' </summary>
    Public Shared Sub AddChart(dataWorksheet As IAmAWorksheet, chartWorksheet As IAmAWorksheet, maxColumnCount As Integer, startStopSamples As Tuple(Of Integer, Integer), startCell As CellAddress, chartTopPosition As Double)
        Dim waveRanges = BuildWaveRanges(dataWorksheet, maxColumnCount, startStopSamples, startCell)
        ' Charts are added through the interop ChartObjects of the underlying sheet, so
        ' chartWorksheet must be the concrete Worksheet wrapper or this cast throws.
        Dim charts = CType(CType(chartWorksheet, Worksheet).NativeWorksheet.ChartObjects(), Microsoft.Office.Interop.Excel.ChartObjects)
        Dim chart = charts.Add(chartLeftPosition, chartTopPosition, chartWidth, chartHeight).Chart

        FormatChart(chart)

        ' A wave whose series cannot be added or styled is skipped and its exception discarded, so
        ' the chart still gets the remaining waves.
        For Each wave In waveRanges
            Try
                If IsCurrent(wave) Then
                    ' A current wave gets a chart of its own just below the main one: with a top
                    ' of 100 the main chart spans 100 to 350 and the current chart starts at 360.
                    AddCurrentChart(dataWorksheet, startStopSamples, startCell, charts, wave, chartHeight + chartTopPosition + 10)
                Else
                    AddSeries(chart, wave)
                    ' FormatSeries styles the last series in the collection, so it has to follow
                    ' AddSeries directly.
                    FormatSeries(chart, wave.Item3)
                End If
            Catch ex As Exception
                ' Do not fail chart creation because of a single series.
            End Try
        Next

        FormatAxes(dataWorksheet, chart, startStopSamples, startCell)
    End Sub

    ''' <summary>
    ''' The series name starts with the sensor prefix, so "mA Sensor" waves match through their "mA"
    ''' label; any wave or measurement name containing "mA" also matches.
    ''' </summary>
    Private Shared Function IsCurrent(wave As Tuple(Of String, IAmARange, Integer)) As Boolean
        Return wave.Item1.Contains("mA")
    End Function

    Private Shared Sub AddCurrentChart(worksheet As IAmAWorksheet, startStopSamples As Tuple(Of Integer, Integer), startCell As CellAddress, charts As Microsoft.Office.Interop.Excel.ChartObjects, wave As Tuple(Of String, IAmARange, Integer), chartTopPosisiton As Double)
        Dim chart = charts.Add(chartLeftPosition, chartTopPosisiton, chartWidth, chartHeight).Chart

        AddSeries(chart, wave)
        FormatChart(chart)
        FormatSeries(chart, wave.Item3)
        FormatAxes(worksheet, chart, startStopSamples, startCell)
    End Sub

    Private Shared Sub AddSeries(chart As Microsoft.Office.Interop.Excel.Chart, wave As Tuple(Of String, IAmARange, Integer))
        Dim series = CType(CType(chart, Microsoft.Office.Interop.Excel._Chart).SeriesCollection(), Microsoft.Office.Interop.Excel.SeriesCollection).NewSeries()

        series.Name = wave.Item1
        series.Values = CType(wave.Item2, Range).NativeRange
        series.AxisGroup = Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary
        ' kV waves go on the secondary value axis, giving them their own scale apart from the
        ' dose-rate series on the primary axis.
        If wave.Item1.Contains("kV") Then
            series.AxisGroup = Microsoft.Office.Interop.Excel.XlAxisGroup.xlSecondary
        End If
    End Sub

    ''' <summary>
    ''' Applies the colour and a 1.2-point line weight to the series with the highest index, i.e.
    ''' the one just added.
    ''' </summary>
    Private Shared Sub FormatSeries(chart As Microsoft.Office.Interop.Excel.Chart, color As Integer)
        Dim seriesCount = CType(CType(chart, Microsoft.Office.Interop.Excel._Chart).SeriesCollection(), Microsoft.Office.Interop.Excel.SeriesCollection).Count
        Dim chartFormat = CType(CType(chart, Microsoft.Office.Interop.Excel._Chart).SeriesCollection(seriesCount), Microsoft.Office.Interop.Excel.Series).Format

        chartFormat.Line.ForeColor.RGB = color
        chartFormat.Line.Weight = 1.2F
    End Sub

    Private Shared Sub FormatChart(chart As Microsoft.Office.Interop.Excel.Chart)
        CType(chart, Microsoft.Office.Interop.Excel._Chart).ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlLine
        CType(chart, Microsoft.Office.Interop.Excel._Chart).HasTitle = False
        CType(chart, Microsoft.Office.Interop.Excel._Chart).HasLegend = True
        CType(chart, Microsoft.Office.Interop.Excel._Chart).Legend.Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom
    End Sub

    ''' <summary>
    ''' Category labels are the sample times, read from the column one right of startCell.Item1 over
    ''' the same rows as the wave data; e.g. startCell (1, 5) and samples (10, 20) give column 2,
    ''' rows 18 to 28.
    ''' </summary>
    Private Shared Sub FormatAxes(worksheet As IAmAWorksheet, chart As Microsoft.Office.Interop.Excel.Chart, startStopSamples As Tuple(Of Integer, Integer), startCell As CellAddress)
        Dim timeCol = startCell.Item1 + 1
        Dim headerRows = startCell.Item2
        Dim bufferRows = 3
        Dim startTime = New CellAddress(timeCol, startStopSamples.Item1 + headerRows + bufferRows)
        Dim endTime = New CellAddress(timeCol, startStopSamples.Item2 + headerRows + bufferRows)
        Dim times = CType(worksheet.GetRange(startTime, endTime), Range)
        Dim xAxis = CType(CType(chart, Microsoft.Office.Interop.Excel._Chart).Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary), Microsoft.Office.Interop.Excel.Axis)

        xAxis.CategoryNames = times.NativeRange
        ' NumberFormat takes invariant format codes, so the format is "#,##0.00" whatever the
        ' application culture is.
        xAxis.TickLabels.NumberFormat = "#,##0.00"
        xAxis.MinorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone
        xAxis.MajorTickMark = Microsoft.Office.Interop.Excel.XlTickMark.xlTickMarkNone

        Dim yAxis = CType(CType(chart, Microsoft.Office.Interop.Excel._Chart).Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary), Microsoft.Office.Interop.Excel.Axis)
        ' Only the primary value axis is pinned to start at zero; the secondary axis used by kV
        ' series keeps Excel's automatic scaling.
        yAxis.TickLabels.NumberFormat = "#,##0.0##"
        yAxis.MinimumScale = 0
    End Sub

    ''' <summary>
    ''' Scans columns from startCell.Item1 + 2 through startCell.Item1 + maxColumnCount - 1, e.g.
    ''' columns 3 and 4 for startCell.Item1 = 1 and maxColumnCount = 4; sample rows are the sample
    ''' offsets plus the header row plus 3.
    ''' </summary>
    Private Shared Function BuildWaveRanges(worksheet As IAmAWorksheet, maxColumnCount As Integer, startStopSamples As Tuple(Of Integer, Integer), startCell As CellAddress) As List(Of Tuple(Of String, IAmARange, Integer))
        Dim timeCol = startCell.Item1
        Dim headerRows = startCell.Item2
        Dim bufferRows = 3
        Dim rangeAddresses = New List(Of Tuple(Of String, IAmARange, Integer))()

        For col = 2 + timeCol To (maxColumnCount - 1 + timeCol)
            Dim startSample = New CellAddress(col, startStopSamples.Item1 + headerRows + bufferRows)
            ' A column whose first sample cell is empty produces no tuple, so that wave is not
            ' plotted at all.
            If IsCellEmpty(worksheet, startSample) Then
                Continue For
            End If

            Dim endSample = New CellAddress(col, startStopSamples.Item2 + headerRows + bufferRows)
            Dim range = worksheet.GetRange(startSample, endSample)
            ' Header layout: wave name on row headerRows, sensor name one row below it,
            ' measurement name two rows below it.
            Dim sensorNameCell = New CellAddress(col, headerRows + 1)
            Dim sensorName = worksheet.GetRange(Of String)(sensorNameCell).Value
            Dim waveNameCell = New CellAddress(col, headerRows + 0)
            Dim waveName = worksheet.GetRange(Of String)(waveNameCell).Value
            Dim measurementNameCell = New CellAddress(col, headerRows + 2)
            Dim measurementName = worksheet.GetRange(Of String)(measurementNameCell).Value
            Dim sensorTitle = GetShortSensorTitle(sensorName)
            ' E.g. sensor "Ion Chamber", wave "Dose Rate" and measurement "M1" give the name "IC
            ' Dose Rate (M1)" and the colour key "Ion Chamber Dose Rate".
            Dim waveText = String.Format("{0} {1} ({2})", sensorTitle, waveName, measurementName)
            Dim color = GetColor(sensorName & " " & waveName)
            rangeAddresses.Add(New Tuple(Of String, IAmARange, Integer)(waveText, range, color))
        Next

        Return rangeAddresses
    End Function

    ''' <summary>
    ''' Value2 is Nothing for an empty cell; a result that is not the concrete Range wrapper is also
    ''' treated as empty.
    ''' </summary>
    Private Shared Function IsCellEmpty(worksheet As IAmAWorksheet, cell As CellAddress) As Boolean
        Dim range = TryCast(worksheet.GetRange(Of Object)(cell), Range)

        If range IsNot Nothing Then
            Return (range.NativeRange.Value2 Is Nothing)
        End If

        Return True
    End Function

    Private Shared Function GetShortSensorTitle(sensorTitle As String) As String
        If _sensorLabels.ContainsKey(sensorTitle) Then
            Return _sensorLabels(sensorTitle)
        End If
        Return sensorTitle
    End Function

    ''' <summary>
    ''' Combinations missing from the table fall back to pure blue, the same colour as Ion Chamber
    ''' Dose Rate.
    ''' </summary>
    Private Shared Function GetColor(title As String) As Integer
        If _waveColors.ContainsKey(title) Then
            Return _waveColors(title)
        End If
        Return RGB(0, 0, 255)
    End Function

End Class
