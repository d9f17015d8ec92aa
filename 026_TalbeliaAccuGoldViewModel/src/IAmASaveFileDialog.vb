''' <summary>
''' Abstracts a save-file prompt so callers can substitute their own implementation.
''' </summary>
Public Interface IAmASaveFileDialog
    Property Filter As String
    Property Title As String
    Property FileName As String
    Function ShowDialog() As Boolean
End Interface
