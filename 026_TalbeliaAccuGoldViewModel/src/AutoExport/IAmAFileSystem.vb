' Puts text appending, file overwriting, and directory creation and existence checks behind an
' interface instead of direct file-system calls.
Imports System.IO

Namespace AutoExport
Public Interface IAmAFileSystem

    Sub AppendText(path As String, text As String)
    Sub WriteText(path As String, text As String)
    Function CreateDirectory(path As String) As DirectoryInfo
    Function DirectoryExists(path As String) As Boolean

End Interface
End Namespace
