Namespace Extensions.SpreadsheetExport.Settings

    ''' <summary>
    ''' The settings of an export to a spreadsheet, as the export dialog returns them.
    ''' </summary>
    Public MustInherit Class SettingsBase

        ''' <summary>
        ''' Whether to export or to cancel.
        ''' </summary>
        Public Property Action As ExportAction = ExportAction.Export

    End Class

    Public Enum ExportAction
        Export
        Cancel
    End Enum

    ''' <summary>
    ''' Which results are exported: those of the list view (with the session's items) or those of
    ''' the matrix (scan) view.
    ''' </summary>
    Public Enum ExportResultsProfil
        List
        Scan
    End Enum

    ''' <summary>
    ''' Whether each measurement fills a column or a row.
    ''' </summary>
    Public Enum ExportFormatOrientation
        ColumnOriented
        RowOriented
    End Enum

    ''' <summary>
    ''' Which units the values are written in.
    ''' </summary>
    Public Enum ExportUnitFormat
        ExportUnit
        ExportAndDeviceUnit
    End Enum

End Namespace
