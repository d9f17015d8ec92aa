' Creates an open-file dialog set up with the given title and filter.
Imports System

Namespace Helpers.FileDialog
Public Interface IOpenFileDialogFactory
    Function Create(ByVal title As String, ByVal filter As String) As IOpenFileDialog
End Interface
End Namespace
