' Code-behind for a draggable wizard window whose steps sit in a tab control. The window closes
' when a CloseActivationWizardMessage reaches it through the shared MVVM Light messenger. Once
' loaded, it disables the tab headers, so the user cannot change steps by clicking a tab.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

<CLSCompliant(False)>
Public Class ActivationWizard

    Public Sub New()

        InitializeComponent()

        ' Registering in the constructor means a close request sent any time after construction
        ' reaches this instance.
        Messenger.Default.Register(Of CloseActivationWizardMessage)(Me, AddressOf OnCloseDialog)


    End Sub

    Private Sub OnCloseDialog(message As CloseActivationWizardMessage)

        Me.Close()

    End Sub

    Private Sub ActivationWizard_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

    Private Sub ActivationWizard_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        'Disable tab header panel to prevent user input
        Dim tabHeaderPanel = TryCast(Me.TabControl.Template.FindName("HeaderPanel", Me.TabControl), TabPanel)
        ' TryCast yields Nothing when the template has no element named HeaderPanel, or when that
        ' element is not a TabPanel; the headers then stay enabled.
        If tabHeaderPanel IsNot Nothing Then
            tabHeaderPanel.IsEnabled = False
        End If

    End Sub

End Class
