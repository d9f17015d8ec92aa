' Exposes the shared SessionLoader.OpenSession through an instance method, so callers can
' substitute the interface. The path, empty by default, is passed on unchanged.
Imports Obdedex.MeasurementFramework.Session

Namespace Helpers.Session
    Public Class SessionLoaderWrapper
        Implements ISessionLoaderWrapper

        Public Async Function OpenSession(Optional ByVal filePath As String = "") As Task(Of MeasurementSession) Implements ISessionLoaderWrapper.OpenSession
            Return Await SessionLoader.OpenSession(filePath)
        End Function

    End Class
End Namespace
