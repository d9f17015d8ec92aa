' Opens a measurement session asynchronously, with the file path as an optional argument.
Imports System.Threading.Tasks
Imports Obdedex.MeasurementFramework.Session

Namespace Helpers.Session
  Public Interface ISessionLoaderWrapper

    Function OpenSession(Optional filePath As String = "") As Task(Of MeasurementSession)

  End Interface
End Namespace
