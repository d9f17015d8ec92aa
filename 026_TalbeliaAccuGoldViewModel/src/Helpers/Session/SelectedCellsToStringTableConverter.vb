' Turns selected grid cells into tab-separated text. Convert optionally writes header rows for the
' selected columns, then a rectangle whose rows are the distinct measurement indexes and whose
' columns are the distinct column display indexes, both in ascending order. Each cell holds the
' item's formatted value, followed by a tab and the unit when units are separated and the item
' type has a unit, so such a column fills two text columns. The selection is enumerated several
' times, so it must yield the same cells on each pass.
Imports System.Text
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session
Imports Obdedex.MeasurementFramework.Converters

Namespace Helpers.Session

    Public Class SelectedCellsToStringTableConverter
        Private ReadOnly _includeHeader As Boolean
        ''' <summary>
        ''' When True, units go into their own text column beside each value instead of a unit
        ''' header row.
        ''' </summary>
        Private ReadOnly _separateUnit As Boolean

        Public Sub New(includeHeader As Boolean, separateUnit As Boolean)
            _includeHeader = includeHeader
            _separateUnit = separateUnit
        End Sub

        Public Function Convert(selectedCells As IEnumerable(Of SelectedCell), columnHeaders As List(Of ListViewColumnHeader)) As String
            Dim stringBuilder = New StringBuilder()
            If _includeHeader Then
                Dim headerList = BuildHeader(selectedCells, columnHeaders)
                AddHeader(headerList, stringBuilder)
            End If

            AddTable(BuildTable(selectedCells, columnHeaders), stringBuilder)

            Return stringBuilder.ToString()
        End Function

        Private Shared Function BuildHeader(selectedCells As IEnumerable(Of SelectedCell), columnHeaders As List(Of ListViewColumnHeader)) As List(Of ListViewColumnHeader)
            Dim headerList = New List(Of ListViewColumnHeader)()
            For Each cell In selectedCells
                Dim columnHeader = GetColumnHeaderByDisplayIndex(columnHeaders, cell.ColumnDisplayIndex)
                ' Each header is added once, then ordered by display index to match the table
                ' columns.
                If Not headerList.Contains(columnHeader) Then headerList.Add(columnHeader)
            Next
            headerList.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Return headerList
        End Function

        Private Shared Function GetColumnHeaderByDisplayIndex(columnHeaders As List(Of ListViewColumnHeader), displayIndex As Integer) As ListViewColumnHeader
            ' Only active headers match; if none does the result is Nothing, and if several share
            ' the index the first wins.
            Return (From element In columnHeaders Where element.DisplayIndex = displayIndex AndAlso element.IsActive).FirstOrDefault()
        End Function

        Private Sub AddHeader(headerList As List(Of ListViewColumnHeader), sb As StringBuilder)
            ' A deferred query, evaluated again by each row builder below.
            Dim itemIdentifierTripleList = (From element In headerList Select element.Triple)
            Dim formatter = New SessionHeaderStringFormatter(_separateUnit)
            sb.AppendLine(String.Join(vbTab, formatter.BuildItemTypeRow(itemIdentifierTripleList)))
            sb.AppendLine(String.Join(vbTab, formatter.BuildSensorTypeRow(itemIdentifierTripleList)))
            ' With separated units the unit appears in each data cell, so no unit header row is
            ' written.
            If (Not _separateUnit) Then sb.AppendLine(String.Join(vbTab, SessionHeaderStringFormatter.BuildUnitRow(itemIdentifierTripleList)))
        End Sub

        Private Function BuildTable(selectedCells As IEnumerable(Of SelectedCell), columnHeaders As List(Of ListViewColumnHeader)) As String(,)
            Dim rows = New List(Of Integer)()
            Dim columns = New List(Of Integer)()
            ScanSelectionForColumnsAndRows(selectedCells, rows, columns)
            ' For cells at rows 5 and 7 and display columns 2 and 0, the array is 2 by 2, with row
            ' 5 at 0, row 7 at 1, column 0 at 0 and column 2 at 1; an empty selection gives an
            ' empty array.
            Dim table As String(,) = New String(rows.Count - 1, columns.Count - 1) {}
            For Each cell In selectedCells
                Dim columnHeader = GetColumnHeaderByDisplayIndex(columnHeaders, cell.ColumnDisplayIndex)
                Dim cellString = BuildCellString(cell.RowMeasurement, columnHeader)
                ' IndexOf turns display and measurement indexes into positions within the sorted
                ' lists from the scan.
                Dim columnIndex = columns.IndexOf(cell.ColumnDisplayIndex)
                Dim rowIndex = rows.IndexOf(cell.RowMeasurement.Index)
                ' Positions in the rectangle that were not selected print as empty, with a tab
                ' in unit-bearing columns.
                table(rowIndex, columnIndex) = cellString
            Next
            For r = 0 To rows.Count - 1
                For c = 0 To columns.Count - 1
                    ' Only unit columns get the tab, so their value and unit sub-columns stay
                    ' aligned with filled rows; other gaps stay Nothing, which appends as nothing.
                    If table(r, c) Is Nothing AndAlso IsUnitColumnAvailable(GetColumnHeaderByDisplayIndex(columnHeaders, columns(c)).Triple.ItemType) Then table(r, c) = vbTab
                Next
            Next

            Return table
        End Function

        ''' <summary>
        ''' Sorting puts rows and columns in grid order regardless of the order in which cells were
        ''' selected.
        ''' </summary>
        Private Shared Sub ScanSelectionForColumnsAndRows(selectedCells As IEnumerable(Of SelectedCell), rows As List(Of Integer), columns As List(Of Integer))
            For Each cell In selectedCells
                Dim columnIndex = cell.ColumnDisplayIndex
                Dim rowIndex = cell.RowMeasurement.Index
                If (Not rows.Contains(rowIndex)) Then rows.Add(rowIndex)
                If (Not columns.Contains(columnIndex)) Then columns.Add(columnIndex)
            Next

            rows.Sort()
            columns.Sort()
        End Sub

        ''' <summary>
        ''' A cell whose measurement has no item for this column is empty, or a lone tab in a unit
        ''' column so it still spans two text columns; a filled unit cell reads value, tab, unit.
        ''' </summary>
        Private Function BuildCellString(measurement As SingleMeasurement, columnHeader As ListViewColumnHeader) As String
            Dim s = ""
            If measurement.MeasurementItemCollection.Contains(columnHeader.Triple) Then
                s = GetValueString(measurement, columnHeader)
                If (IsUnitColumnAvailable(columnHeader.Triple.ItemType)) Then s = s & vbTab & GetUnitString(measurement, columnHeader)
            ElseIf (IsUnitColumnAvailable(columnHeader.Triple.ItemType)) Then
                s = vbTab
            End If

            Return s
        End Function

        Private Function IsUnitColumnAvailable(itemType As ItemType) As Boolean
            Return _separateUnit AndAlso HasUnit(itemType)
        End Function

        Private Shared Function HasUnit(itemType As ItemType) As Boolean
            ' Item2 of the standard definition is the unit; types whose unit equals
            ' StandardUnits.Empty get no unit column.
            Dim unit = ItemTypeUnitAndValueDefinitionDictionary.Standard(itemType).Item2
            Return Not Obdedex.MeasurementFramework.Units.StandardUnits.Empty.Equals(unit)
        End Function

        Private Shared Function GetValueString(measurement As SingleMeasurement, columnHeader As ListViewColumnHeader)
            ' Values are formatted without their unit in the current culture, while the unit text
            ' below uses the current UI culture.
            Dim converter = New MeasurementToTrimmedResultDataConverter(New TrimmedResultDataConverter With {.IncludeUnit = False}, Formats.ListFormatFactory.ListFormats)
            Return converter.Convert(measurement.MeasurementItemCollection, Nothing, columnHeader.Triple, Threading.Thread.CurrentThread.CurrentCulture)
        End Function

        Private Shared Function GetUnitString(measurement As SingleMeasurement, columnHeader As ListViewColumnHeader)
            Dim measurementItem = measurement.MeasurementItemCollection(columnHeader.Triple)
            Dim converter = New ItemTypeToUnitConverter()
            Return converter.Convert(measurementItem.IdentifierTriple.ItemType, Nothing, Formats.ListFormatFactory.ListFormats, Threading.Thread.CurrentThread.CurrentUICulture)
        End Function

        Private Shared Sub AddTable(table As String(,), sb As StringBuilder)
            ' Cells are joined by tabs and rows by CRLF with none after the last row; header rows
            ' end via AppendLine, so the table starts on its own line.
            For row = 0 To table.GetLength(0) - 1
                For column = 0 To table.GetLength(1) - 1
                    sb.Append(table(row, column))
                    If (column < table.GetLength(1) - 1) Then sb.Append(vbTab)
                Next

                If (row < table.GetLength(0) - 1) Then sb.Append(vbCrLf)
            Next
        End Sub
    End Class
End Namespace
