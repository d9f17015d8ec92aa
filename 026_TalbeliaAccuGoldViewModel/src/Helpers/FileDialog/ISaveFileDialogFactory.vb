' Produces save dialogs, either with defaults or with a caller-given title, filter and default
' file name.
Namespace Helpers.FileDialog

  Public Interface ISaveFileDialogFactory
    Function Create() As ISaveFileDialog
    Function Create(title As String, filter As String, defaultFileName As String) As ISaveFileDialog

  End Interface

End Namespace
