' Checks whether raw data exists, reports its full file path, and exports it to a target path.
Namespace Helpers
Public Interface IExportRawData
    Function IsRawDataAvailable() As Boolean
    Function GetRawDataFileNameWithFullPath() As String
    Sub ExportRawData(targetPath As String)
End Interface
End Namespace
