' Backs the presets page of the app menu: it loads a profile tree in the background each time the
' menu is shown, reports whether the selected connection interface supports preset-mode measuring,
' and mirrors the connection's online state. State arrives through the MVVM Light messenger and a
' PropertyChanged subscription, not through calls from the view. Opening a preset asks another
' receiver for a profile file through a callback message. Once a path comes back, the tree is
' reset and a start-measuring message carries that path on.
Imports System.IO.Abstractions
Imports System.ComponentModel
Imports Obdedex.LogWrapper
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports System.Threading.Tasks

Namespace ViewModels.AppMenu
    Public Class AppMenuPresetsViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' The <see cref="IsProfileModeSupported" /> property's name.
        ''' </summary>
        Private Const IsProfileModeSupportedPropertyName As String = "IsProfileModeSupported"

        Private Shared ReadOnly Log As Logger = New Logger()
        Private ReadOnly _profileTreeProvider As IProfileTreeProvider
        Private ReadOnly _dispatcherHelper As IAmADispatcherHelper
        Private ReadOnly _connectionTypes As ConnectionTypeDefinitions
        Private ReadOnly _profileFavoritesAdapter As ProfileFavoritesAdapter
        Private ReadOnly _fileSystem As IFileSystem
        Private ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel
        Private ReadOnly _profileTreeViewModel As ProfileTreeViewModel
        ''' <summary>
        ''' Interface used to answer IsProfileModeSupported; it starts from the saved settings and
        ''' is replaced whenever a SwitchConnectionInterfaceMessage arrives.
        ''' </summary>
        Private _selectedConnectionInterface As ConnectionInterfaceType


        ''' <summary>
        ''' Production entry point that supplies real file-system, tree-provider and dispatcher
        ''' implementations and forwards them to the injectable constructor below.
        ''' </summary>
        Sub New(messenger As IMessenger, connectionTypes As ConnectionTypeDefinitions, settings As SettingsWrapper, yukonConnectionViewModel As YukonConnectionViewModel, profileFavoritesAdapter As ProfileFavoritesAdapter)
            Me.New(New FileSystem(), settings, New ProfileTreeProvider(), yukonConnectionViewModel, New DispatcherHelper(), messenger, connectionTypes, profileFavoritesAdapter)
        End Sub

        Public Sub New(fileSystem As IFileSystem,
                       settings As SettingsWrapper,
                       ProfileTreeProvider As IProfileTreeProvider,
                       yukonConnectionViewModel As YukonConnectionViewModel,
                       dispatcherHelper As IAmADispatcherHelper,
                       messenger As IMessenger,
                       connectionTypes As ConnectionTypeDefinitions,
                       profileFavoritesAdapter As ProfileFavoritesAdapter)

            MyBase.New(messenger)
            _fileSystem = fileSystem
            _profileTreeProvider = ProfileTreeProvider
            _dispatcherHelper = dispatcherHelper
            _connectionTypes = connectionTypes
            _profileFavoritesAdapter = profileFavoritesAdapter
            _yukonConnectionViewModel = yukonConnectionViewModel

            _selectedConnectionInterface = settings.LastConnectionInterface

            ' The child tree view model shares this instance's provider, file system, dispatcher
            ' helper, favorites adapter and messenger; it is created once and afterwards only
            ' reinitialized or reset.
            _profileTreeViewModel = New ProfileTreeViewModel(ProfileTreeProvider, fileSystem, _dispatcherHelper, _profileFavoritesAdapter, messenger)

            ' IsOnline only reads through to the connection view model, so this subscription is
            ' what lets it raise its own change notification when the source changes.
            AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged

            _OpenPresetCommand = New TrackingRelayCommand(AddressOf OnOpenPreset, NameOf(AppMenuPresetsViewModel), NameOf(OpenPresetCommand))
            _CancelCommand = New RelayCommand(AddressOf OnCancelCommand)
            ' Registrations come last, so no message can reach a handler before the fields that
            ' handler uses are assigned.
            MessengerInstance.Register(Of ShowAppMenuMessage)(Me, AddressOf OnShowAppMenuMessage)
            MessengerInstance.Register(Of SwitchConnectionInterfaceMessage)(Me, AddressOf OnSwitchConnectionInterfaceMessage)
        End Sub

        Private Sub OnCancelCommand()
            MessengerInstance.Send(New CloseAppMenuMessage())
        End Sub

        Private Sub OnYukonConnectionViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            If e.PropertyName Is NameOf(YukonConnectionViewModel.IsOnline) Then
                RaisePropertyChanged(NameOf(IsOnline))
            End If
        End Sub

        Private Sub OnShowAppMenuMessage(obj As ShowAppMenuMessage)
            UpdateProfileTree() 'Reload profile tree 
        End Sub

        Private Sub OnSwitchConnectionInterfaceMessage(msg As SwitchConnectionInterfaceMessage)
            _selectedConnectionInterface = msg.ConnectionInterface
            ' IsProfileModeSupported has no backing field, so this notification tells bindings to
            ' re-read the computed value for the new interface.
            RaisePropertyChanged(IsProfileModeSupportedPropertyName)
        End Sub

        Public ReadOnly Property IsProfileModeSupported As Boolean
            Get
                ' Evaluated on every read; for example, after a switch to an interface without
                ' preset-mode support this returns False until another switch message arrives.
                Return _connectionTypes.HasInterfaceSupportForStack(_selectedConnectionInterface, ConnectionMeasurementStack.PresetMode)
            End Get
        End Property

        ReadOnly Property IsOnline As Boolean
            Get
                Return _yukonConnectionViewModel.IsOnline
            End Get
        End Property

        Private Sub UpdateProfileTree()
            Try
                ' The tree loads on a thread-pool task that is not awaited, so the menu opens
                ' without waiting. The inner handler logs failures inside Init, while the outer
                ' one only sees errors raised while starting the task.
                Task.Run(Sub()
                             Try
                                 _profileTreeViewModel.Init()
                             Catch ex As Exception
                                 Log.[Error]("Error while loading profile tree", ex)
                             End Try
                         End Sub)
            Catch exception As Exception
                Log.[Error]("Error while loading profile tree", exception)
            End Try
        End Sub

        Private Sub OnOpenPreset()
            MessengerInstance.Send(New SelectMeasurementProfileFileMessage(
                                       Sub(filePath)
                                           ' Runs only if the receiver of
                                           ' SelectMeasurementProfileFileMessage invokes the
                                           ' callback with a chosen path; the tree is reset before
                                           ' measuring starts with that file.
                                           _profileTreeViewModel.Reset()
                                           'If you update this message, please also check AppMenuSettingsViewModel
                                           MessengerInstance.Send(New SetCustomPresetAndStartMeasuringMessage(filePath))
                                       End Sub))
        End Sub

        Public ReadOnly Property OpenPresetCommand As RelayCommand


        Public ReadOnly Property ProfileTreeViewModel As ProfileTreeViewModel
            Get
                Return _profileTreeViewModel
            End Get
        End Property

        Public ReadOnly Property CancelCommand As RelayCommand
    End Class
End Namespace
