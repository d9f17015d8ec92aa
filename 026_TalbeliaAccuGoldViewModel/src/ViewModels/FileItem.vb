' Immutable record of a file for display: path, name and last-access time are set once, and
' LastAccessedDateString joins the short date and short time in the current culture.
Imports System.IO
Imports GalaSoft.MvvmLight

Namespace ViewModels
Public Class FileItem
    Inherits ViewModelBase


    Public ReadOnly Property Name As String
    Public ReadOnly Property FilePath As String
    Public ReadOnly Property LastAccessedDate As DateTime
    Public ReadOnly Property LastAccessedDateString As String
        Get
            Return $"{LastAccessedDate.ToShortDateString} {LastAccessedDate.ToShortTimeString}"
        End Get
    End Property

    Public Sub New(filePath As String, name As String, lastAccessedDate As DateTime)
        _FilePath = filePath
        _Name = name
        _LastAccessedDate = lastAccessedDate
    End Sub

    Public Shared Function FromFileInfo(fileInfo As Object) As FileItem
        ' Members are read late-bound from Object, and the extension is dropped from the name,
        ' e.g. "run.csv" becomes "run".
        Return New FileItem(fileInfo.FullName, Path.GetFileNameWithoutExtension(fileInfo.Name), fileInfo.LastAccessTime)
    End Function


End Class
End Namespace
