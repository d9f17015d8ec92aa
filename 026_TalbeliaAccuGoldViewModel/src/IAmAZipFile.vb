''' <summary>
''' A disposable zip archive that takes text entries and directories.
''' </summary>
Public Interface IAmAZipFile
    Inherits IDisposable

    Sub AddEntry(entryName As String, content As String)
    Sub AddDirectory(directoryName As String)
End Interface
