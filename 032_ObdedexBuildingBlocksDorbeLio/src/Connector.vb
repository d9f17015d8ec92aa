''' <summary>
''' Access to the place where the version information is kept.
''' </summary>
Public MustInherit Class Connector
    Implements IDisposable

    ''' <summary>
    ''' The latest version of every document, keyed by its document id.
    ''' </summary>
    Public MustOverride Function GetVersions() As IDictionary(Of String, VersionInfo)

    Public MustOverride Function IsOnline() As OnlineStates

    Protected Overridable Sub Dispose(disposing As Boolean)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
