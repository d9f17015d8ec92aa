' Builds an open-file dialog wrapper preset with a title and filter. The real dialog is only
' created when the wrapper's ShowDialog is called.
Namespace Helpers.FileDialog
    Public Class OpenFileDialogFactory
        Implements IOpenFileDialogFactory
        Public Function Create(title As String, filter As String) As IOpenFileDialog Implements IOpenFileDialogFactory.Create
            Return New OpenFileDialogWrapper With {.Title = title, .Filter = filter}
        End Function
    End Class
End Namespace
