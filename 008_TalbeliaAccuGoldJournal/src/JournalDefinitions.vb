Imports System.IO

''' <summary>
''' Where the journal keeps its index and its session files.
''' </summary>
Public NotInheritable Class JournalDefinitions

    ''' <summary>
    ''' Per-user roaming application data folder, beside the measuring settings.
    ''' </summary>
    Public Shared ReadOnly JournalDefaultWorkspace As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Talbelia", "Accu-Gold 3", "Journal")

    Private Sub New()
    End Sub

End Class
