' Holds the three measurement pages (main, wave, additional) in a fixed-order collection and
' tracks which page is shown. It does this through the collection's default WPF collection view,
' whose current-item changes set CurrentContent and a forward/backward direction flag. Navigation
' comes from the bound relay commands or from messenger messages, and both routes call the same
' ChangeTo methods. Those methods queue the collection-view move on the UI dispatcher and set four
' flags so that only one is true. Switching to the list view does not move the collection view; it
' only sends a session-view message to whoever handles it. The constructor must fill the
' collection before hooking CurrentChanged, and create the commands before the first switch to the
' main page.
Option Strict On
Option Explicit On
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data
Imports Talbelia.AccuGold.ViewModel.Header
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.LogWrapper

Namespace ViewModels.MeasurementViewModels

    Public Class MeasurementContainerViewModel
        Inherits ContentViewModelBase

        Private Shared ReadOnly Log As Logger =
                New Logger("Talbelia.AccuGold.ViewModel.RuntimeViewModels.MeasurementViewModels.MeasurementContainerViewModel")

        '##########################ContainerFunctions#########################

        Private _goForward As Boolean

        ''' <summary>
        ''' The child pages are created once in the constructor and live as long as this container.
        ''' </summary>
        Private ReadOnly _measurementMainViewModel As MeasurementMainViewModel
        Private ReadOnly _measurementWaveViewModel As MeasurementWaveViewModel
        Private ReadOnly _measurementAdditionalViewModel As MeasurementAdditionalViewModel

        ''' <summary>
        ''' Holds the last item taken from the collection view and is compared with the new position
        ''' in OnCurrentChanged to choose the direction. It stays Nothing until the constructor's
        ''' explicit OnCurrentChanged call.
        ''' </summary>
        Private _currentContent As ContentViewModelBase
        ''' <summary>
        ''' The order of items matters: ChangeToMainView, ChangeToWaveView and
        ''' ChangeToAdditionalView move to indices 0, 1 and 2.
        ''' </summary>
        Private ReadOnly _views As ObservableCollection(Of ContentViewModelBase)
        ''' <summary>
        ''' This is the default view, so any WPF control bound to Views shares its current item, and
        ''' a selection made in the UI also raises CurrentChanged.
        ''' </summary>
        Private ReadOnly _collectionView As ICollectionView


        ''' <summary>
        ''' This is an auto-property, so assigning it here raises no PropertyChanged, unlike the
        ''' Header in MeasurementViewModelBase.
        ''' </summary>
        Public Overrides Property Header As HeaderBase

        Public ReadOnly Property Views As ObservableCollection(Of ContentViewModelBase)
            Get
                Return _views
            End Get
        End Property

        Private ReadOnly _settingsWrapper As SettingsWrapper

        Public Sub New(settingsWrapper As SettingsWrapper)
            ' Uses the application-wide default messenger, so the navigation messages registered
            ' in InitMessaging come from any sender using Messenger.Default.
            Me.New(settingsWrapper, Messenger.Default)


        End Sub

        Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
            MyBase.New(messenger)
            _settingsWrapper = settingsWrapper
            ' One filter instance is passed to both the main and the wave pages, so a filter
            ' change made through one is seen by the other.
            Dim bandwidthFilterViewModel As New BandwidthFilterViewModel
            Dim profileStore As MeasureProfileStore = New MeasureProfileStore()
            ' The profiles are loaded once. The main page gets the whole collection, and the wave
            ' page gets only its AutoProfile.
            Dim viewingProfileCollectionViewModel As ViewingProfileCollectionViewModel =
                    ViewingProfileCollectionViewModel.LoadFromProfileStore(profileStore)

            _measurementMainViewModel = New MeasurementMainViewModel(bandwidthFilterViewModel, New ClipboardWrapper(),
                                                                     _settingsWrapper, messenger,
                                                                     viewingProfileCollectionViewModel,
                                                                     New RawDataExporter())
            _measurementWaveViewModel = New MeasurementWaveViewModel(bandwidthFilterViewModel,
                                                                     viewingProfileCollectionViewModel.AutoProfile,
                                                                     settingsWrapper)
            _measurementAdditionalViewModel = New MeasurementAdditionalViewModel()

            _views = New ObservableCollection(Of ContentViewModelBase)
            _views.Add(_measurementMainViewModel)
            _views.Add(_measurementWaveViewModel)
            _views.Add(_measurementAdditionalViewModel)

            _collectionView = CollectionViewSource.GetDefaultView(_views)
            ' The handler is hooked only after all three items are added, so building the
            ' collection does not trigger navigation.
            AddHandler _collectionView.CurrentChanged, AddressOf OnCurrentChanged

            InitCommands()
            InitMessaging()

            ' The move itself is only queued on the dispatcher, so the collection view's current
            ' item has not changed yet when the constructor goes on.
            ChangeToMainView()


            ' This call sets CurrentContent synchronously from the view's current item, which for
            ' a non-empty list starts at the first item (the main page). With _currentContent
            ' still Nothing, IndexOf returns -1; position 0 is not below -1, so GoForward becomes
            ' True.
            OnCurrentChanged(Nothing, Nothing)
        End Sub

        Private Sub InitCommands()
            _moveToListViewCommand = New TrackingRelayCommand(AddressOf ChangeToListView, "MeasurementContainerViewModel",
                                                              "MoveToListView")
            _moveToMainViewCommand = New TrackingRelayCommand(AddressOf ChangeToMainView, "MeasurementContainerViewModel",
                                                              "MoveToMainView")
            _moveToWaveViewCommand = New TrackingRelayCommand(AddressOf ChangeToWaveView, "MeasurementContainerViewModel",
                                                              "MoveToWaveView")
            _moveToAdditionalViewCommand = New TrackingRelayCommand(AddressOf ChangeToAdditionalView,
                                                                    "MeasurementContainerViewModel",
                                                                    "MoveToAdditionalView")
        End Sub

        Private Sub InitMessaging()
            ' Each registration uses Me as the recipient and ignores the message payload; any
            ' message of that type triggers the switch.
            MessengerInstance.Register(Of ChangeToMeasurementMainViewMessage)(Me, Sub(x) ChangeToMainView())
            MessengerInstance.Register(Of ChangeToMeasurementWaveViewMessage)(Me, Sub(x) ChangeToWaveView())
            MessengerInstance.Register(Of ChangeToMeasurementAdditionalViewMessage)(Me,
                                                                                    Sub(x) ChangeToAdditionalView())
        End Sub

        ''' <summary>
        ''' Worked example: going from the wave page (index 1) to the main page (position 0) gives 0
        ''' &lt; 1, so GoForward is False. Going to the additional page (2) gives True. Reselecting
        ''' the same item also gives True.
        ''' </summary>
        Private Sub OnCurrentChanged(sender As Object, e As EventArgs)
            If (_collectionView.CurrentPosition < _views.IndexOf(_currentContent)) Then
                GoForward = False
            Else
                GoForward = True
            End If
            CurrentContent = DirectCast(_collectionView.CurrentItem, ContentViewModelBase)
        End Sub

#Region "Section Display"
        Public Property CurrentContent As ContentViewModelBase
            Get
                Return _currentContent
            End Get
            Set(value As ContentViewModelBase)
                _currentContent = value
                ' This also notifies IsMeasurementNavigationVisible, so any binding that depends
                ' on the current page re-reads it.
                RaisePropertyChanged("CurrentContent")
                RaisePropertyChanged("IsMeasurementNavigationVisible")
            End Set
        End Property

        ''' <summary>
        ''' These four flags are set only by the ChangeTo methods, and after each of those calls
        ''' exactly one of them is true. All are False until the constructor's ChangeToMainView
        ''' runs.
        ''' </summary>
        Dim _isSessionViewCurrentContent As Boolean = False

        Public Property IsSessionViewCurrentContent As Boolean
            Get
                Return _isSessionViewCurrentContent
            End Get
            Private Set(value As Boolean)
                _isSessionViewCurrentContent = value
                RaisePropertyChanged("IsSessionViewCurrentContent")
            End Set
        End Property

        Dim _isMainViewCurrentContent As Boolean = False

        Public Property IsMainViewCurrentContent As Boolean
            Get
                Return _isMainViewCurrentContent
            End Get
            Private Set(value As Boolean)
                _isMainViewCurrentContent = value
                RaisePropertyChanged("IsMainViewCurrentContent")
            End Set
        End Property

        Dim _isWaveViewCurrentContent As Boolean = False

        Public Property IsWaveViewCurrentContent As Boolean
            Get
                Return _isWaveViewCurrentContent
            End Get
            Private Set(value As Boolean)
                _isWaveViewCurrentContent = value
                RaisePropertyChanged("IsWaveViewCurrentContent")
            End Set
        End Property

        Dim _isAdditionalViewCurrentContent As Boolean = False

        Public Property IsAdditionalViewCurrentContent As Boolean
            Get
                Return _isAdditionalViewCurrentContent
            End Get
            Private Set(value As Boolean)
                _isAdditionalViewCurrentContent = value
                RaisePropertyChanged("IsAdditionalViewCurrentContent")
            End Set
        End Property

        Public ReadOnly Property MeasurementMainViewModel As MeasurementMainViewModel
            Get
                Return _measurementMainViewModel
            End Get
        End Property

        Public ReadOnly Property MeasurementWaveViewModel As MeasurementWaveViewModel
            Get
                Return _measurementWaveViewModel
            End Get
        End Property

        Public ReadOnly Property MeasurementAdditionalViewModel As MeasurementAdditionalViewModel
            Get
                Return _measurementAdditionalViewModel
            End Get
        End Property

        ''' <summary>
        ''' True when the newly current item sits at or after the previous one in Views. The setter
        ''' is public, so a view can also overwrite it.
        ''' </summary>
        Public Property GoForward As Boolean
            Get
                Return _goForward
            End Get
            Set(value As Boolean)
                _goForward = value
                RaisePropertyChanged("GoForward")
            End Set
        End Property
#End Region

#Region "Change View Commands"

        Private _moveToListViewCommand As RelayCommand

        Public ReadOnly Property MoveToListViewCommand As RelayCommand
            Get
                Return _moveToListViewCommand
            End Get
        End Property

        Private _moveToMainViewCommand As RelayCommand

        Public ReadOnly Property MoveToMainViewCommand As RelayCommand
            Get
                Return _moveToMainViewCommand
            End Get
        End Property

        Private _moveToWaveViewCommand As RelayCommand

        Public ReadOnly Property MoveToWaveViewCommand As RelayCommand
            Get
                Return _moveToWaveViewCommand
            End Get
        End Property

        Private _moveToAdditionalViewCommand As RelayCommand

        Public ReadOnly Property MoveToAdditionalViewCommand As RelayCommand
            Get
                Return _moveToAdditionalViewCommand
            End Get
        End Property

        ''' <summary>
        ''' This does not touch the collection view, so CurrentContent keeps the last measurement
        ''' page while the session view is shown. The flags are set right after the synchronous Send
        ''' returns.
        ''' </summary>
        Private Sub ChangeToListView()
            Log.Debug("ChangeToListView-Command")
            Dim msg As ChangeToSessionViewMessage = New ChangeToSessionViewMessage()
            MessengerInstance.Send(Of ChangeToSessionViewMessage)(msg)
            IsSessionViewCurrentContent = True
            IsMainViewCurrentContent = False
            IsWaveViewCurrentContent = False
            IsAdditionalViewCurrentContent = False


        End Sub

        Private Sub ChangeToMainView()
            Log.Debug("ChangeToMainView-Command")

            ' DispatcherHelper.RunAsync posts to the UI dispatcher, so the four flag setters below
            ' run before this move happens. DispatcherHelper must already be initialized on the UI
            ' thread.
            GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(Sub() _collectionView.MoveCurrentTo(_views(0)))

            IsSessionViewCurrentContent = False
            IsMainViewCurrentContent = True
            IsWaveViewCurrentContent = False
            IsAdditionalViewCurrentContent = False
            ' This is queued after the move, so all four flags are raised again once the
            ' collection view has switched. That lets bindings see a consistent state after the
            ' tab change.
            GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(Sub() NotifySelectedTabChanged())
        End Sub

        Private Sub ChangeToWaveView()
            Log.Debug("ChangeToWaveView-Command")
            ' Index 1 is the wave page, as set by the order of Add calls in the constructor.
            GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(Sub() _collectionView.MoveCurrentTo(_views(1)))

            IsSessionViewCurrentContent = False
            IsMainViewCurrentContent = False
            IsWaveViewCurrentContent = True
            IsAdditionalViewCurrentContent = False
            GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(Sub() NotifySelectedTabChanged())
        End Sub

        Private Sub ChangeToAdditionalView()
            Log.Debug("ChangeToAdditionalView-Command")
            ' Index 2 is the additional page. Like the other switches, the move happens later on
            ' the dispatcher.
            GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(Sub() _collectionView.MoveCurrentTo(_views(2)))

            IsSessionViewCurrentContent = False
            IsMainViewCurrentContent = False
            IsWaveViewCurrentContent = False
            IsAdditionalViewCurrentContent = True
            GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(Sub() NotifySelectedTabChanged())

        End Sub

        ''' <summary>
        ''' This only re-raises the notifications without changing any value, so bound controls
        ''' re-read the current flags.
        ''' </summary>
        Private Sub NotifySelectedTabChanged()
            RaisePropertyChanged("IsSessionViewCurrentContent")
            RaisePropertyChanged("IsMainViewCurrentContent")
            RaisePropertyChanged("IsWaveViewCurrentContent")
            RaisePropertyChanged("IsAdditionalViewCurrentContent")
        End Sub

#End Region
    End Class

End Namespace
