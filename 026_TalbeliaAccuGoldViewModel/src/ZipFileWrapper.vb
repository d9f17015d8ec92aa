Imports Obdedex.MeasurementFramework.Zip

''' <summary>
''' Adapts ZipFile to IAmAZipFile. The wrapper owns the zip file and disposes it.
''' </summary>
Public Class ZipFileWrapper
    Implements IAmAZipFile

    Private ReadOnly _zipFile As ZipFile

#Region "Constructors"

    Public Sub New(zipFile As ZipFile)
        _zipFile = zipFile
    End Sub

#End Region 'Constructors

#Region "Methods"

    Public Sub AddDirectory(directoryName As String) Implements IAmAZipFile.AddDirectory
        _zipFile.AddDirectory(directoryName)
    End Sub

    Public Sub AddEntry(entryName As String, content As String) Implements IAmAZipFile.AddEntry
        _zipFile.AddEntry(entryName, content)
    End Sub

#End Region 'Methods

#Region "IDisposable Support"

    Private _disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Repeated Dispose calls dispose the zip file only once.
        If Not _disposedValue Then
            If disposing Then
                _zipFile.Dispose()
            End If
            _disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared here; suppressing it still covers subclasses that add one.
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
