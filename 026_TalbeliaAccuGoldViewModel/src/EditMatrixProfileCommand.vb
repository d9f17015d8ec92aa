' Pairs a given command with an icon character and the resource keys for the edit-profile button
' label and tooltip, created visible.
Imports System.Windows.Input

Public Class EditMatrixProfileCommand
    Inherits UICommandWithIcon

    Public Sub New(command As ICommand)
        MyBase.New(
            command,
            ChrW(&He5b2),
            My.Resources.ViewModelResources.ResourceManager,
            "MeasurementView_EditProfileButton_Label",
            "MeasurementView_EditProfileButton_Tooltip",
            True
            )
    End Sub
End Class
