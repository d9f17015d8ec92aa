Imports System.IO.Abstractions

Namespace Persistence
    ''' <summary>
    ''' Groups directory and file operations as members that take string paths, so any
    ''' implementation can be substituted; GetDirectoryInfoFromName is the only member whose
    ''' signature exposes a System.IO.Abstractions type.
    ''' </summary>
    Public Interface IFileSystemWrapper
        Sub CreateDirectory(path As String)
        ''' <summary>
        ''' Returns the System.IO.Abstractions DirectoryInfoBase, not System.IO.DirectoryInfo.
        ''' </summary>
        Function GetDirectoryInfoFromName(path As String) As DirectoryInfoBase
        Sub CreateAndCloseFile(path As String)
        Function ReadAllTextFromFile(path As String) As String
        Sub WriteAllTextToFile(path As String, content As String)
        Function FileExists(path As String) As Boolean
    End Interface
End Namespace
