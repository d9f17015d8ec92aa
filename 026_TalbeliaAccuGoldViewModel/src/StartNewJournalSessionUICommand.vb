' Pairs a given command with an icon character and the resource keys for the
' start-new-journal-session button label and tooltip, created visible.
Imports System.Windows.Input

Public Class StartNewJournalSessionUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf8fd),
            My.Resources.ViewModelResources.ResourceManager,
            "MeasurementView_StartNewJournalSessionButton_Label",
            "MeasurementView_StartNewJournalSessionButton_Tooltip",
            True
            )
    End Sub
End Class
