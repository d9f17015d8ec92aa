' Wraps the WPF OpenFileDialog behind an interface. Title and Filter are held until ShowDialog
' builds a dialog from them, and FileName then reads the path chosen in that dialog.
Imports Microsoft.Win32
Namespace Helpers.FileDialog
    Public Class OpenFileDialogWrapper
        Implements IOpenFileDialog

        Private _openFileDialog As OpenFileDialog

        Property Filter As String Implements IOpenFileDialog.Filter
        Property Title As String Implements IOpenFileDialog.Title

        ReadOnly Property FileName As String Implements IOpenFileDialog.FileName
            Get
                ' Before the first ShowDialog no dialog exists, so an empty string is returned.
                If _openFileDialog IsNot Nothing Then Return _openFileDialog.FileName
                Return ""
            End Get
        End Property

        Public Function ShowDialog() As Boolean Implements IOpenFileDialog.ShowDialog
            ' A new dialog is built on every call, so settings changed since the last show take
            ' effect. CheckFileExists rejects names of files that do not exist.
            _openFileDialog = New OpenFileDialog With {.Filter = Filter, .Title = Title, .CheckFileExists = True}
            Return _openFileDialog.ShowDialog().Value
        End Function

    End Class
End Namespace
