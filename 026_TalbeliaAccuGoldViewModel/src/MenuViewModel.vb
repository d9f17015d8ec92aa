' Menu view model exposing a close-application command. The command is created only outside design
' mode, so it stays Nothing in a designer. It is a SendMessageMenuAction typed with
' CloseApplicationMessage and named "CloseApp", and its callback sends a CloseMenuMessage on the
' default messenger.
Imports System.Windows.Input
Imports Obdedex.BuildingBlocks.Tracking
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Public Class MenuViewModel
    Inherits GalaSoft.MvvmLight.ViewModelBase

    Private ReadOnly _processStarter As IStartAProcess

    Private Shared ReadOnly Log As Logger = New Logger(GetType(MenuViewModel).FullName)

    Private _CloseAppCommand As ICommand
    Public ReadOnly Property CloseAppCommand As ICommand
        Get
            Return _CloseAppCommand
        End Get
    End Property


    Public Sub New(processStarter As IStartAProcess)

        Me._processStarter = processStarter

        ' Skipping command creation in the designer leaves CloseAppCommand as Nothing there.
        If Not IsInDesignMode Then
            InitCommands()
        End If
    End Sub

    Private Sub InitCommands()
        _CloseAppCommand = New SendMessageMenuAction(Of CloseApplicationMessage)(AddressOf SendCloseMenuMessage, "CloseApp")

    End Sub


    ''' <summary>
    ''' Shared because it uses only the default messenger and no instance state.
    ''' </summary>
    Private Shared Sub SendCloseMenuMessage()
        Messenger.Default.Send(Of Messages.Navigation.CloseMenuMessage)(New CloseMenuMessage())
    End Sub

End Class
