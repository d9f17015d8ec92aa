Imports System.IO
Imports System.IO.IsolatedStorage

''' <summary>
''' Text files in the isolated storage of this assembly, in the scope given (Machine or User); the
''' Assembly scope is always added. The store is opened on first use.
''' </summary>
Public Class IsolatedStorage
    Implements IAmAFileStorage

    ''' <summary>
    ''' Assembly is always added, so passing User gives User Or Assembly.
    ''' </summary>
    Private ReadOnly _scope As IsolatedStorageScope
    ''' <summary>
    ''' Opened on first access and cleared on Dispose, so use after Dispose opens a new store.
    ''' </summary>
    Private _store As IsolatedStorageFile

    Public Sub New(scope As IsolatedStorageScope)
        _scope = scope Or IsolatedStorageScope.Assembly
    End Sub

    Private ReadOnly Property Store As IsolatedStorageFile
        Get
            If _store Is Nothing Then
                _store = IsolatedStorageFile.GetStore(_scope, Nothing, Nothing)
            End If
            Return _store
        End Get
    End Property

    Public Function FileExists(fileName As String) As Boolean Implements IAmAFileStorage.FileExists
        Return Store.FileExists(fileName)
    End Function

    Public Function ReadFile(fileName As String) As String Implements IAmAFileStorage.ReadFile
        ' FileMode.Open throws for a missing file, so callers check FileExists first.
        Using stream As New IsolatedStorageFileStream(fileName, FileMode.Open, FileAccess.Read, Store)
            Using reader As New StreamReader(stream)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    Public Sub WriteFile(fileName As String, content As String) Implements IAmAFileStorage.WriteFile
        ' FileMode.Create truncates an existing file, so the content replaces it entirely.
        Using stream As New IsolatedStorageFileStream(fileName, FileMode.Create, FileAccess.Write, Store)
            Using writer As New StreamWriter(stream)
                writer.Write(content)
            End Using
        End Using
    End Sub

    Public Sub DeleteFile(fileName As String) Implements IAmAFileStorage.DeleteFile
        ' Deleting a file that is not there does nothing.
        If Store.FileExists(fileName) Then
            Store.DeleteFile(fileName)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _store IsNot Nothing Then
            _store.Dispose()
            _store = Nothing
        End If
    End Sub
End Class
