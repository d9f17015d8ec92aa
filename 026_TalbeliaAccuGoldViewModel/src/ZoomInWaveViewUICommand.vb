' Pairs a given command with an icon character and the resource keys for the zoom-in label and
' tooltip, created visible.
Imports System.Windows.Input

Public Class ZoomInWaveViewUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf8c5),
            My.Resources.ViewModelResources.ResourceManager,
            "Command_Wave_ZoomIn_Label",
            "Command_Wave_ZoomIn_Tooltip",
            True
            )
    End Sub
End Class
