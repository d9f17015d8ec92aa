' File-system seam that lets ApplicationVersionTracker check executables and read their names and
' product versions without touching disk.
Namespace Contract
    Friend Interface IFileVersionExtractor
        Function FileExists(exePath As String) As Boolean
        Function GetFileNameWithoutExtension(exePath As String) As String
        Function GetProductVersion(exePath As String) As String
    End Interface
End Namespace
