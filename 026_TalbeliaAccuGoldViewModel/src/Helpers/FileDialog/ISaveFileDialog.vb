' Save-file dialog whose Filter, Title and FileName are all settable, unlike the open dialog's
' read-only FileName.
Imports System

Namespace Helpers.FileDialog

Public Interface ISaveFileDialog

    Property Filter As String
    Property Title As String
    Property FileName As String
    Function ShowDialog() As Boolean
End Interface
End Namespace
