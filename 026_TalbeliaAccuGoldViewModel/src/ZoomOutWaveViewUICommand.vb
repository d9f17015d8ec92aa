' Pairs a given command with an icon character and the resource keys for the zoom-out label and
' tooltip, created visible.
Imports System.Windows.Input

Public Class ZoomOutWaveViewUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf8c7),
            My.Resources.ViewModelResources.ResourceManager,
            "Command_Wave_ZoomOut_Label",
            "Command_Wave_ZoomOut_Tooltip",
            True
            )
    End Sub
End Class
