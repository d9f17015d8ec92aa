' Closes the wizard when a CloseReanalyzeWizardMessage arrives through the default MVVM Light
' messenger, disables its tab headers once loaded, and moves it on left-button drags.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Public Class ReanalyzeWizard

    Public Sub New()
        InitializeComponent()
        Messenger.Default.Register(Of CloseReanalyzeWizardMessage)(Me, AddressOf OnCloseDialog)
    End Sub

    Private Sub ReanalyzeWizard_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

    Private Sub ReanalyzeWizard_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The header panel comes from the TabControl's template, so it is found by name only after
        ' loading; a missing or differently typed part leaves the headers enabled.
        Dim headerPanel = TryCast(TabControl.Template.FindName("HeaderPanel", TabControl), TabPanel)
        If headerPanel IsNot Nothing Then
            headerPanel.IsEnabled = False
        End If
    End Sub

    Private Sub OnCloseDialog(obj As CloseReanalyzeWizardMessage)
        Close()
    End Sub

    ''' <summary>
    ''' Also handles MouseDown alongside the handler above; any exception from DragMove is swallowed
    ''' here.
    ''' </summary>
    Private Sub ReanalyzeWizardWindowMouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        Try
            If e.ChangedButton = MouseButton.Left Then Me.DragMove()
        Catch ex As Exception

        End Try

    End Sub
End Class
