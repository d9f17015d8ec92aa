' Pairs a given command with an icon character and the resource keys for the set-auto-ROI label
' and tooltip, created visible.
Imports System.Windows.Input

Public Class SetAutoRoiWaveViewUICommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&He8bf),
            My.Resources.ViewModelResources.ResourceManager,
            "Command_Wave_SetAutoRoi_Label",
            "Command_Wave_SetAutoRoi_Tooltip",
            True
            )
    End Sub
End Class
