' Pairs a given command with an icon character and the resource keys for the export-wave-to-Excel
' label and tooltip, created visible.
Imports System.Windows.Input

Public Class ExportWaveToExcelUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf6b0),
            My.Resources.ViewModelResources.ResourceManager,
            "MeasurementView_ExportWaveToExcelButton_Label",
            "MeasurementView_ExportWaveToExcelButton_Tooltip",
            True
            )
    End Sub
End Class
