' Pairs a given command with an icon character and the resource keys for the units-menu button
' label and tooltip, created visible.
Imports System.Windows.Input

Public Class OpenSettingsCommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf6ab),
            My.Resources.ViewModelResources.ResourceManager,
            "MeasurementView_OpenUnitsMenuButton_Label",
            "MeasurementView_OpenUnitsMenuButton_Tooltip",
            True
            )
    End Sub
End Class
