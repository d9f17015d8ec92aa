' Wraps the WPF SaveFileDialog behind an interface and keeps its settings until ShowDialog builds
' a fresh dialog from them.
Imports Microsoft.Win32

Namespace Helpers.FileDialog
    Public Class SaveFileDialogWrapper
        Implements ISaveFileDialog

        Private _proposedFileName As String
        Private _saveFileDialog As SaveFileDialog

        Property Filter As String Implements ISaveFileDialog.Filter
        Property Title As String Implements ISaveFileDialog.Title

        ''' <summary>
        ''' FileName works differently in each direction. Setting it only stores a name to propose
        ''' in the next dialog. Reading it returns the path chosen in the last dialog, or an empty
        ''' string if no dialog has been shown yet.
        ''' </summary>
        Property FileName As String Implements ISaveFileDialog.FileName
            Get
                If _saveFileDialog IsNot Nothing Then Return _saveFileDialog.FileName
                Return ""
            End Get
            Set(value As String)
                _proposedFileName = value
            End Set
        End Property

        Public Function ShowDialog() As Boolean Implements ISaveFileDialog.ShowDialog
            _saveFileDialog = New SaveFileDialog With {.Filter = Filter, .Title = Title, .FileName = _proposedFileName}
            Return _saveFileDialog.ShowDialog().Value
        End Function

    End Class
End Namespace
