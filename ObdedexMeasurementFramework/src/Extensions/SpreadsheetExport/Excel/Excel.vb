Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Obdedex.MeasurementFramework.Types

Namespace Extensions.SpreadsheetExport.Excel

    ''' <summary>
    ''' The settings of an export to an Excel workbook: where to (the modus), which results and
    ''' columns (the triples), and how they are laid out.
    ''' </summary>
    Public Class Excel
        Inherits SettingsBase

        Public Property FormatOrientation As ExportFormatOrientation = ExportFormatOrientation.ColumnOriented
        Public Property UnitFormat As ExportUnitFormat = ExportUnitFormat.ExportUnit
        Public Property IncludeIndex As Boolean
        Public Property UseHierarchicalIndex As Boolean
        Public Property ResultsProfile As ExportResultsProfil = ExportResultsProfil.List
        Public Property Triples As IEnumerable(Of MeasurementItemIdentifierTriple) = New List(Of MeasurementItemIdentifierTriple)
        Public Property SelectedModus As ModusBase

    End Class

End Namespace
