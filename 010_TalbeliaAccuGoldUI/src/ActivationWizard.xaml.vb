' Hosts the activation wizard window. It closes when a CloseActivationWizardMessage arrives
' through the default messenger, and on load it disables the tab header panel so users can't jump
' between steps by clicking tabs.
Imports System.Windows
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.UI.Controls
Imports MahApps.Metro.Controls
Imports GalaSoft.MvvmLight.Messaging

<CLSCompliant(False)>
Public Class ActivationWizard
    Inherits Controls.TrackingMetroWindow

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Messenger.Default.Register(Of CloseActivationWizardMessage)(Me, AddressOf OnCloseDialog)

    End Sub

    Private Sub ActivationWizard_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The panel is looked up by the name "HeaderPanel" in the TabControl's template; if it
        ' isn't found, the tabs stay clickable.
        Dim headerPanel = TryCast(TabControl.Template.FindName("HeaderPanel", TabControl), System.Windows.Controls.Primitives.TabPanel)
        If headerPanel IsNot Nothing Then
            headerPanel.IsEnabled = False ' disables touching of tabs
        End If
    End Sub

    Private Sub OnCloseDialog(message As CloseActivationWizardMessage)
        Close()
    End Sub
End Class
