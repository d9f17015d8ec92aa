' Adapts the Win32 SaveFileDialog to IAmASaveFileDialog. Filter, Title and the proposed file name
' are only stored until ShowDialog, which builds a new dialog from them on every call. FileName
' reads the path from the most recently shown dialog, or an empty string before any dialog exists.
Imports Microsoft.Win32


''' <summary>
''' Wrapper around SaveFileDialog so that we can mock it out for unit tests.
''' </summary>
Public Class SaveFileDialogWrapper
    Implements IAmASaveFileDialog

    Public Property Filter As String Implements IAmASaveFileDialog.Filter
    Public Property Title As String Implements IAmASaveFileDialog.Title

    Public Property FileName As String Implements IAmASaveFileDialog.FileName
        Get
            If _saveFileDialog IsNot Nothing Then
                Return _saveFileDialog.FileName
            Else
                Return ""
            End If
        End Get

        Set
            ' Only stored, so reading FileName does not return this value until a dialog has
            ' copied it in.
            _proposedFileName = Value
        End Set
    End Property

    Private _proposedFileName As String
    Private _saveFileDialog As SaveFileDialog

    Public Function ShowDialog() As Boolean Implements IAmASaveFileDialog.ShowDialog
        _saveFileDialog = New SaveFileDialog() With {
            .Filter = Filter,
            .Title = Title,
            .FileName = _proposedFileName
        }

        Return _saveFileDialog.ShowDialog().Value
    End Function
End Class
