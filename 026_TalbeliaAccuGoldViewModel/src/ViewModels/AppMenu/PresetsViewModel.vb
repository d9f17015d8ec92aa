' Backs a dialog for choosing measurement presets. It builds a profile tree view model from the
' injected services, refreshes that tree on a background task when the view loads, and reports
' whether the chosen connection interface supports preset mode and whether the connection is
' online. IsOnline changes on the connection view model are passed on to this view model's
' bindings. A SwitchConnectionInterfaceMessage replaces the stored interface and re-raises
' IsProfileModeSupported. Opening a preset sends a file-selection message whose callback resets
' the tree, asks for the chosen file to be applied and measurement started, and closes the dialog.
Imports System.ComponentModel
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers

Namespace ViewModels.AppMenu
    Public Class PresetsViewModel
        Inherits ViewModelBase

        Private Shared ReadOnly Log As New Logger
        Private ReadOnly _profileTreeProvider As IProfileTreeProvider
        Private ReadOnly _dispatcherHelper As IAmADispatcherHelper
        Private ReadOnly _connectionTypes As ConnectionTypeDefinitions
        Private ReadOnly _profileFavoritesAdapter As ProfileFavoritesAdapter

        Private ReadOnly _fileSystem As IFileSystem

        Private ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel
        Private ReadOnly _profileTreeViewModel As ProfileTreeViewModel
        ''' <summary>
        ''' Set to USB in the constructor and changed only by OnSwitchConnectionInterfaceMessage. It
        ''' is the sole input that varies in IsProfileModeSupported.
        ''' </summary>
        Private _selectedConnectionInterface As ConnectionInterfaceType

        Public ReadOnly Property IsProfileModeSupported As Boolean
            Get
                ' Evaluated on every read, so bindings only see a new value when
                ' OnSwitchConnectionInterfaceMessage raises the change notification.
                Return _connectionTypes.HasInterfaceSupportForStack(_selectedConnectionInterface, ConnectionMeasurementStack.PresetMode)
            End Get
        End Property

        Public ReadOnly Property IsOnline As Boolean
            Get
                ' Passed through from the connection view model. Its change notification is
                ' relayed by OnYukonConnectionViewModelPropertyChanged.
                Return _yukonConnectionViewModel.IsOnline
            End Get
        End Property

        Public ReadOnly Property OpenPresetCommand As RelayCommand
        Public ReadOnly Property CancelCommand As RelayCommand
        Public ReadOnly Property LoadedCommand As RelayCommand
        Public ReadOnly Property ProfileTreeViewModel As ProfileTreeViewModel
            Get
                Return _profileTreeViewModel
            End Get
        End Property

        Public Sub New(messenger As IMessenger, connectionTypes As ConnectionTypeDefinitions, settings As SettingsWrapper, yukonConnectionViewModel As YukonConnectionViewModel, profileFavoritesAdapter As ProfileFavoritesAdapter)
            ' Creates concrete file system, profile tree provider and dispatcher helper instances,
            ' then hands them to the constructor that takes these services as interfaces.
            Me.New(New FileSystem, settings, New ProfileTreeProvider, yukonConnectionViewModel, New DispatcherHelper, messenger, connectionTypes, profileFavoritesAdapter)
        End Sub

        Public Sub New(fileSystem As IFileSystem, settings As SettingsWrapper, ProfileTreeProvider As IProfileTreeProvider, yukonConnectionViewModel As YukonConnectionViewModel, dispatcherHelper As IAmADispatcherHelper, messenger As IMessenger, connectionTypes As ConnectionTypeDefinitions, profileFavoritesAdapter As ProfileFavoritesAdapter)
            MyBase.New(messenger)

            _fileSystem = fileSystem
            _profileTreeProvider = ProfileTreeProvider
            _dispatcherHelper = dispatcherHelper
            _connectionTypes = connectionTypes
            _profileFavoritesAdapter = profileFavoritesAdapter

            _yukonConnectionViewModel = yukonConnectionViewModel
            _selectedConnectionInterface = ConnectionInterfaceType.USB
            ' The tree view model shares the same provider, file system, dispatcher helper,
            ' favorites adapter and messenger that this class received.
            _profileTreeViewModel = New ProfileTreeViewModel(ProfileTreeProvider, fileSystem, _dispatcherHelper, _profileFavoritesAdapter, messenger)
            ' Subscribes to the connection view model so this class can re-announce its IsOnline
            ' changes.
            AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged

            ' Only the open command is a tracking command, identified by the class name and the
            ' command name. Cancel and Loaded are plain relay commands.
            _OpenPresetCommand = New TrackingRelayCommand(AddressOf OnOpenPreset, NameOf(PresetsViewModel), NameOf(OpenPresetCommand))
            _CancelCommand = New RelayCommand(AddressOf OnCancelCommand)
            _LoadedCommand = New RelayCommand(AddressOf OnLoaded)
            MessengerInstance.Register(Of SwitchConnectionInterfaceMessage)(Me, AddressOf OnSwitchConnectionInterfaceMessage)
        End Sub

        Private Sub OnLoaded()
            UpdateProfileTree()
        End Sub

        Private Sub OnCancelCommand()
            ' Closes the dialog without resetting the tree or choosing a preset.
            MessengerInstance.Send(Of CloseMeasuringSettingsDialogMessage)(New CloseMeasuringSettingsDialogMessage())
        End Sub

        Private Sub OnYukonConnectionViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            'sendet changed EVENT IsOnline
            If e.PropertyName Is "IsOnline" Then
                ' Re-raised under this class's own property name, so views bound here refresh even
                ' though the value lives on the connection view model.
                RaisePropertyChanged("IsOnline")
            End If
        End Sub

        Private Sub OnSwitchConnectionInterfaceMessage(msg As SwitchConnectionInterfaceMessage)
            _selectedConnectionInterface = msg.ConnectionInterface
            RaisePropertyChanged(NameOf(IsProfileModeSupported))

        End Sub

        Private Sub UpdateProfileTree()
            Try
                ' Init runs off the calling thread, so loading the tree does not block the loaded
                ' handler.
                Task.Run(Sub()
                             Try
                                 _profileTreeViewModel.Init()
                             Catch exc As Exception
                                 Log.Error("Error while loading profile tree", exc)
                             End Try
                         End Sub)
            Catch exc As Exception
                Log.Error("Error while loading profile tree", exc)
            End Try
        End Sub

        Private Sub OnOpenPreset()
            ' The receiver of this message supplies the chosen path through the callback. The
            ' callback resets the tree first, then requests that the file be set as a custom
            ' preset and measuring start, and finally closes the dialog.
            MessengerInstance.Send(Of SelectMeasurementProfileFileMessage)(New SelectMeasurementProfileFileMessage(Sub(filePath As String)
                                                                                                                       _profileTreeViewModel.Reset()
                                                                                                                       MessengerInstance.Send(Of SetCustomPresetAndStartMeasuringMessage)(New SetCustomPresetAndStartMeasuringMessage(filePath))

                                                                                                                       MessengerInstance.Send(Of CloseMeasuringSettingsDialogMessage)(New CloseMeasuringSettingsDialogMessage())
                                                                                                                   End Sub))
        End Sub


    End Class

End Namespace
