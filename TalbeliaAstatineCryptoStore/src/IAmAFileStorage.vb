''' <summary>
''' Named text files that can be checked, read, written and deleted, disposably.
''' </summary>
Public Interface IAmAFileStorage
    Inherits IDisposable

    Function FileExists(fileName As String) As Boolean
    Function ReadFile(fileName As String) As String
    Sub WriteFile(fileName As String, content As String)
    Sub DeleteFile(fileName As String)
End Interface
