' Pairs a given command with an icon character and the resource keys for the copy-wave label and
' tooltip, created visible.
Imports System.Windows.Input

Public Class CopyWaveToClipboardUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf32a),
            My.Resources.ViewModelResources.ResourceManager,
            "Command_Wave_CopyToClipboard_Label",
            "Command_Wave_CopyToClipboard_Tooltip",
            True
            )
    End Sub
End Class
