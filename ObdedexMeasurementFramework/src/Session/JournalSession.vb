Imports System.IO
Imports System.IO.Abstractions

Namespace Session

    ''' <summary>
    ''' A session kept in the journal: its file is "&lt;id&gt;.agold3" in the journal workspace.
    ''' </summary>
    Public Class JournalSession
        Inherits MeasurementSession

        Public Const FileExtension As String = ".agold3"

        Public Sub New(measurements As MeasurementCollection, workspace As String, title As String, id As Guid)
            MyBase.New(measurements, Path.Combine(workspace, id.ToString() & FileExtension), title, id, Date.Now)
        End Sub

        ''' <summary>
        ''' A journal session read from its file.
        ''' </summary>
        Friend Sub New(measurements As MeasurementCollection, title As String, id As Guid, updatedAt As Date, fileName As String)
            MyBase.New(measurements, fileName, title, id, updatedAt)
        End Sub

        ''' <summary>
        ''' Writes the session to its own file, creating the workspace folder if needed.
        ''' </summary>
        Public Sub Save(fileSystem As IFileSystem)
            Dim folder = Path.GetDirectoryName(FileName)
            If Not String.IsNullOrEmpty(folder) Then fileSystem.Directory.CreateDirectory(folder)
            SaveAs(fileSystem, FileName, Nothing)
        End Sub

    End Class

End Namespace
