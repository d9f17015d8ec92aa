' Pairs a given command with an icon character and the resource keys for the re-analyze button
' label and tooltip, created visible.
Imports System.Windows.Input

Public Class ReanalyzeUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf191),
            My.Resources.ViewModelResources.ResourceManager,
            "MeasurementView_ReAnalyzeButton_Label",
            "MeasurementView_ReAnalyzeButton_Tooltip",
            True
            )
    End Sub
End Class
