' Open-file dialog with settable Title and Filter, a read-only FileName, and ShowDialog returning
' a Boolean.
Imports System

Namespace Helpers.FileDialog
Public Interface IOpenFileDialog

    ReadOnly Property FileName As String
    Property Title As String
    Property Filter As String
    Function ShowDialog() As Boolean
End Interface
End Namespace
