' Pairs a given command with an icon character and the resource keys for the zoom-reset label and
' tooltip, created visible.
Imports System.Windows.Input

Public Class ResetWaveViewUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf691),
            My.Resources.ViewModelResources.ResourceManager,
            "Command_Wave_ZoomReset_Label",
            "Command_Wave_ZoomReset_Tooltip",
            True
            )
    End Sub
End Class
