Partial Public Class CustomizeMatrixLayoutUICommand
    Inherits UICommandWithIcon

    ''' <summary>
    ''' The matrix layout is customized in the matrix window, so the command opens (or brings back) that window.
    ''' </summary>
    Public Sub New()
        MyBase.New(
            New GalaSoft.MvvmLight.Command.RelayCommand(Sub() GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(New Messages.Navigation.ShowMatrixWindowMessage())),
            ChrW(&HE8A9),
            My.Resources.ViewModelResources.ResourceManager,
            "MeasurementView_CustomizeMatrixLayoutButton_Label",
            "MeasurementView_CustomizeMatrixLayoutButton_Tooltip",
            True
            )
    End Sub
End Class
