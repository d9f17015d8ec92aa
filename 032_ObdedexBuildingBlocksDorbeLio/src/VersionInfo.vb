''' <summary>
''' Carries one version result, or, with ExceptionOccoured set by the async path, the Exception that
''' stopped the lookup.
''' </summary>
Public Class VersionInfo
    Public Property Version() As Version
    Public Property FileName() As String
    Public Property Description() As String
    Public Property ExceptionOccoured() As Boolean
    Public Property Exception() As Exception
End Class
