Imports XL = Microsoft.Office.Interop.Excel

''' <summary>
''' Exports through ExcelExporter and the Excel wrapper into a new instance of the Excel stand-in,
''' then reads what landed in its worksheets.
''' </summary>
Public Class ExcelExporterTests

    ''' <summary>
    ''' The factory keeps the Excel application it creates in App, which the tests read after
    ''' exporting.
    ''' </summary>
    Private ReadOnly _factory As New KeptInstanceFactory()
    Private ReadOnly _exporter As ExcelExporter

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test exports into a fresh application.
    ''' </summary>
    Public Sub New()
        _exporter = New ExcelExporter(New Excel(_factory))
    End Sub

    ''' <summary>
    ''' Each row array becomes one list row of the collection, in order.
    ''' </summary>
    Private Shared Function Table(ParamArray rows As Object()()) As CellCollection
        Dim cells As New CellCollection()
        For Each row In rows
            cells.Add(row.ToList())
        Next
        Return cells
    End Function

    ''' <summary>
    ''' ActiveSheet arrives untyped, so the sheet is cast before a range is read.
    ''' </summary>
    Private Function Cell(sheet As Object, address As String) As Object
        Return CType(sheet, XL.Worksheet).Range(address).Value
    End Function

    <Fact>
    Public Sub SessionExportWritesHeaderUnitsAndOneRowPerMeasurement()
        Dim cells = Table(New Object() {"Measurement", "Dose", "kVp"},
                          New Object() {"", "µGy", "kV"},
                          New Object() {"M1", 1.5, 80.2},
                          New Object() {"M2", 2.25, 90.1})

        Assert.True(_exporter.CanExport())
        ' There is one number format per column: "@" for A, "0.00" for B and "0.0" for C.
        ' CellAddressComplete.Empty() starts the export at A1, as the checks show.
        _exporter.ExportSession(cells, {"@", "0.00", "0.0"}, CellAddressComplete.Empty())

        Dim app = _factory.App
        Dim sheet = app.ActiveSheet
        Assert.Equal({"Measurement", "Dose", "kVp"}, {Cell(sheet, "A1"), Cell(sheet, "B1"), Cell(sheet, "C1")})
        Assert.Equal({"µGy", "kV"}, {Cell(sheet, "B2"), Cell(sheet, "C2")})
        Assert.Equal({"M1", 1.5, 80.2}, {Cell(sheet, "A3"), Cell(sheet, "B3"), Cell(sheet, "C3")})
        Assert.Equal({"M2", 2.25, 90.1}, {Cell(sheet, "A4"), Cell(sheet, "B4"), Cell(sheet, "C4")})
        ' The four table rows fill rows 1 to 4, and nothing is written below them.
        Assert.Null(Cell(sheet, "A5"))
        ' Column B carries the second format down to its last row.
        Assert.Equal("0.00", CType(sheet, XL.Worksheet).Range("B4").NumberFormat)
        ' Released after the export: Excel is left visible and usable.
        Assert.True(app.Visible AndAlso app.Interactive AndAlso app.ScreenUpdating)
    End Sub

    <Fact>
    Public Sub CellsStartingWithFormulaCharactersAreWrittenAsText()
        ' With an empty format list, text that starts like a formula still reads back as the same
        ' text, not as a computed result.
        _exporter.ExportSession(Table(New Object() {"=SUM(A1:A9)", "@home", "a=b"}), {}, CellAddressComplete.Empty())

        Dim sheet = _factory.App.ActiveSheet
        Assert.Equal({"=SUM(A1:A9)", "@home", "a=b"}, {Cell(sheet, "A1"), Cell(sheet, "B1"), Cell(sheet, "C1")})
    End Sub

    <Fact>
    Public Sub AddedSheetsTakeTheNextFreeNumberOfTheirExactName()
        Dim wrapper As New Excel(_factory)
        ' Only exact duplicates get a suffix. "AG Measurement 12" does not clash with "AG
        ' Measurement 1", whose second and third copies become "(2)" and "(3)"; the default
        ' "Sheet1" stays first.
        For Each name In {"AG Measurement 12", "AG Measurement 1", "AG Measurement 1", "AG Measurement 1"}
            wrapper.AddEmptyWorksheet(name)
        Next

        Dim names = _factory.App.ActiveWorkbook.Worksheets.Cast(Of XL.Worksheet).Select(Function(s) s.Name)
        Assert.Equal({"Sheet1", "AG Measurement 12", "AG Measurement 1", "AG Measurement 1 (2)", "AG Measurement 1 (3)"}, names)
    End Sub

    Private Shared Function Measurement(waveCells As CellCollection) As MeasurementCells
        ' The sheet names looked up below end in 3, like the "Measurement 3" header here; only the
        ' wave table changes between tests.
        Return New MeasurementCells(Table(New Object() {"Measurement 3", "2026-12-14"}),
                                    Table(New Object() {"Profile", "Dose"}, New Object() {"CT", "1.0"}),
                                    Table(New Object() {"Dose", 1.5, "µGy"}),
                                    Table(New Object() {"Dose", 1.5, "µGy"}, New Object() {"Time", 0.2, "s"}),
                                    Table(New Object() {"Start", 0}),
                                    waveCells)
    End Function

    <Fact>
    Public Sub WaveExportWritesSamplesAndChartsThem()
        ' The table has three header rows (name, sensor and unit), then five samples; sample 4 has
        ' Dose Rate 10 + 4 = 14.
        Dim waves = Table(New Object() {"Index", "Time", "Dose Rate", "Current"},
                          New Object() {"", "", "Ion Chamber", "mA Sensor"},
                          New Object() {"", "s", "µGy/s", "mA"})
        For i = 0 To 4
            waves.Add(New List(Of Object) From {i.ToString(), i * 0.001, 10.0 + i, 200.0})
        Next

        ' The second value is the last sample index, 4, and the chart ranges below end at row 12 +
        ' 4 = 16.
        _exporter.ExportMeasurement(Measurement(waves), New CellAddress(0, 4))

        Dim book = _factory.App.ActiveWorkbook
        Dim measurementSheet = CType(book.Worksheets("AG Measurement 3"), XL.Worksheet)
        Dim rawSheet = CType(book.Worksheets("AG Raw Results 3"), XL.Worksheet)
        ' Header (1 row), blank, "Wave Results", blank, "Wave Header" (1 row), blank, "Sample Data":
        ' the wave block starts at row 9 and its samples at row 12.
        Assert.Equal("Sample Data", Cell(rawSheet, "A8"))
        Assert.Equal("Dose Rate", Cell(rawSheet, "C9"))
        ' Sample 4 sits at row 12 + 4 = 16.
        Assert.Equal(14.0, Cell(rawSheet, "C16"))
        ' The all-results block starts one column to the right of the four wave columns A to D.
        Assert.Equal("All Results", Cell(rawSheet, "E8"))

        Dim charts = CType(measurementSheet.ChartObjects(), XL.ChartObjects)
        ' There is one chart each for Dose Rate and Current; Index is not charted, and Time is the
        ' category axis.
        Assert.Equal(2, charts.Count)
        Dim doseSeries = CType(charts.Item(1), XL.ChartObject).Chart.SeriesCollection(1)
        Dim currentSeries = CType(charts.Item(2), XL.ChartObject).Chart.SeriesCollection(1)
        ' The series name joins a prefix, the column name and the column's unit in parentheses.
        Assert.Equal("IC Dose Rate (µGy/s)", doseSeries.Name)
        Assert.Equal("$C$12:$C$16", doseSeries.Values.Address())
        Assert.Equal("mA Current (mA)", currentSeries.Name)
        Assert.Equal("$D$12:$D$16", currentSeries.Values.Address())
        Dim timeAxis = CType(charts.Item(1), XL.ChartObject).Chart.Axes(XL.XlAxisType.xlCategory, XL.XlAxisGroup.xlPrimary)
        Assert.Equal("$B$12:$B$16", timeAxis.CategoryNames.Address())
    End Sub

    <Fact>
    Public Sub WaveExportPastTheRowLimitWritesWhatFitsAndThrows()
        Dim sample As New List(Of Object) From {"0"}
        Dim waves As New CellCollection()
        For i = 1 To 1048570
            waves.Add(sample)
        Next

        Dim ex = Assert.Throws(Of TargetWorksheetRowLimitReachedException)(Sub() _exporter.ExportMeasurement(Measurement(waves), New CellAddress(0, 4)))

        ' The wave block starts at row 9, so rows 9 to 1048576, the last row of a sheet, take
        ' 1048568 of the 1048570 wave rows; the other 2 are not written.
        Assert.Equal("Cannot export all wave data. 1048568 of 1048570 exported!", ex.Message)
        Dim rawSheet = _factory.App.ActiveWorkbook.Worksheets("AG Raw Results 3")
        ' The last sheet row is filled.
        Assert.Equal("0", Cell(rawSheet, "A1048576"))
        ' The sections after the waves are still written.
        Assert.Equal("All Results", Cell(rawSheet, "B8"))
    End Sub

    <Fact>
    Public Sub WaveExportPastTheRowLimitChartsUpToTheLastExportedSample()
        Dim sample As New List(Of Object) From {"0"}
        Dim waves As New CellCollection()
        For i = 1 To 1100000
            waves.Add(sample)
        Next

        ' The whole wave: samples 0 to 1099996 follow the three wave header rows.
        Assert.Throws(Of TargetWorksheetRowLimitReachedException)(Sub() _exporter.ExportMeasurement(Measurement(waves), New CellAddress(0, 1099996)))

        ' The chart is built even though the export threw.
        Dim measurementSheet = CType(_factory.App.ActiveWorkbook.Worksheets("AG Measurement 3"), XL.Worksheet)
        Dim chart = CType(CType(measurementSheet.ChartObjects(), XL.ChartObjects).Item(1), XL.ChartObject).Chart
        Dim times = CType(chart.Axes(XL.XlAxisType.xlCategory), XL.Axis).CategoryNames
        ' The time range stops at the last sheet row, 1048576, not at row 12 + 1099996.
        Assert.Equal("$B$12:$B$1048576", times.Address())
    End Sub
End Class
