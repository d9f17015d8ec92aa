' File-system abstraction for appending or overwriting text files, and for checking directories or
' creating them and getting their DirectoryInfo.
Imports System.IO

Namespace Helpers.AutoExport
Public Interface IAmAFileSystem
    Sub AppendText(ByVal path As String, ByVal text As String)
    Sub WriteText(ByVal path As String, ByVal text As String)
    Function CreateDirectory(ByVal path As String) As DirectoryInfo
    Function DirectoryExists(ByVal path As String) As Boolean
End Interface
End Namespace
