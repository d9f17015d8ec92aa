' Disposable source of session-to-Excel exporters, each created with a header and a separate-unit
' flag.
Imports System

Namespace Helpers.Session

  Public Interface ICreateSessionExporters
    Inherits IDisposable
    Function CreateExporterWithHeader(separateUnit As Boolean) As IExportASessionToExcel

  End Interface
End Namespace
