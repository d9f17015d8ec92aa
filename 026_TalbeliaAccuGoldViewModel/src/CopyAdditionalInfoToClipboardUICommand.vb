' Pairs a given command with an icon character and the resource keys for the copy-additional-info
' label and tooltip, and creates it visible.
Imports System.Windows.Input

Public Class CopyAdditionalInfoToClipboardUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&Hf32a),
            My.Resources.ViewModelResources.ResourceManager,
            "Command_AdditionalInfo_CopyToClipboard_Label",
            "Command_AdditionalInfo_CopyToClipboard_Tooltip",
            True
            )
    End Sub
End Class
