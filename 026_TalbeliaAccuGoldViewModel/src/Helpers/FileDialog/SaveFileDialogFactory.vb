' Creates save-file dialog wrappers, either blank or preset with a title, filter and proposed file
' name. Nothing is shown until the caller invokes ShowDialog on the result.
Namespace Helpers.FileDialog
    Public Class SaveFileDialogFactory
        Implements ISaveFileDialogFactory

        Public Function Create() As ISaveFileDialog Implements ISaveFileDialogFactory.Create
            Return New SaveFileDialogWrapper()
        End Function

        Public Function Create(title As String, filter As String, defaultFileName As String) As ISaveFileDialog Implements ISaveFileDialogFactory.Create
            Return New SaveFileDialogWrapper With {.Title = title, .Filter = filter, .FileName = defaultFileName}
        End Function

    End Class
End Namespace
