''' <summary>
''' Reads file existence, product version and the bare file name through the contract interface,
''' delegating each to the standard .NET file, version and path calls.
''' </summary>
Friend Class FileVersionExtractor
    Implements Obdedex.BuildingBlocks.Tracking.Contract.IFileVersionExtractor

    Public Function FileExists(ByVal exePath As String) As Boolean Implements Obdedex.BuildingBlocks.Tracking.Contract.IFileVersionExtractor.FileExists
        Return System.IO.File.Exists(exePath)
    End Function

    Public Function GetProductVersion(ByVal exePath As String) As String Implements Obdedex.BuildingBlocks.Tracking.Contract.IFileVersionExtractor.GetProductVersion
        ' Reads the version resource of the file; a missing file makes GetVersionInfo throw.
        Return FileVersionInfo.GetVersionInfo(exePath).ProductVersion
    End Function

    Public Function GetFileNameWithoutExtension(ByVal exePath As String) As String Implements Obdedex.BuildingBlocks.Tracking.Contract.IFileVersionExtractor.GetFileNameWithoutExtension
        ' For "C:\apps\Tool.exe" this returns "Tool".
        Return System.IO.Path.GetFileNameWithoutExtension(exePath)
    End Function
End Class
