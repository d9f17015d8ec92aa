' Pairs a given command with an icon character and the resource keys for the export-raw-data label
' and tooltip, created visible.
Imports System.Windows.Input

Public Class ExportRawDataUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf6b0),
            My.Resources.ViewModelResources.ResourceManager,
            "Command_AdditionalInfo_ExportRawData_Label",
            "Command_AdditionalInfo_ExportRawData_Tooltip",
            True
            )
    End Sub
End Class
