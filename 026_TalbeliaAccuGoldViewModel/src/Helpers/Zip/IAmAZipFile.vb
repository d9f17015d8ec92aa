' Disposable zip archive being written, which takes text entries and directories by name.
Namespace Helpers.Zip

  Public Interface IAmAZipFile
    Inherits IDisposable
    Sub AddEntry(entryName As String, content As String)
    Sub AddDirectory(directoryName As String)
  End Interface
End Namespace
