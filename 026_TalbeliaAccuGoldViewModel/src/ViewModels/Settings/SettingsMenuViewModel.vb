' Builds the settings menu as one observable list of entry view models, either in a main layout of
' five entries or in a list layout of seven. Messenger messages switch between the two layouts. A
' view language change recreates every entry and rebuilds whichever layout was showing. All
' entries share the settings wrapper and the messenger given to the constructor, and Dispose
' unregisters from the messenger before disposing the entries.
Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace ViewModels.Settings
    Public Class SettingsMenuViewModel
        Inherits ViewModelBase
        Implements IDisposable

        Private ReadOnly _settingsWrapper As SettingsWrapper
        Private _title As String
        Private _doseUnitSettingsEntry As DoseUnitSettingsEntry
        Private _doseRateTimeBaseSettingsEntry As DoseRateTimeBaseSettingsEntry
        Private _doseScalingSettingsEntry As SettingsEntry
        Private _unitPositionSettingsEntry As UnitPositionSettingsEntry
        Private _preferredVoltageTypeSettingsEntry As PreferredVoltageTypeSettingsEntry
        Private _dapAreaUnitSettingsEntry As DapAreaUnitSettingsEntry
        Private _dlpLengthUnitSettingsEntry As DlpLengthUnitSettingsEntry

        Public Property Title As String
            Get
                Return _title
            End Get
            Private Set
                _title = Value
                RaisePropertyChanged(NameOf(Title))
            End Set
        End Property

        ''' <summary>
        ''' The same collection instance is kept for the object's whole life; each build clears and
        ''' refills it, so bound views follow along through collection change notifications.
        ''' </summary>
        Public ReadOnly Property Settings As ObservableCollection(Of SettingsEntry) = New ObservableCollection(Of SettingsEntry)()

        Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
            ' The base constructor stores the messenger as MessengerInstance, which InitSettings
            ' and RegisterMessenges then use, so it must run first.
            MyBase.New(messenger)
            _settingsWrapper = settingsWrapper
            InitSettings()
            BuildMainSettingsMenu()
            ' Registration comes after the first build, so the main menu is in place before any
            ' message can swap it.
            RegisterMessenges()
        End Sub

        Private Sub InitSettings()
            _doseUnitSettingsEntry = New DoseUnitSettingsEntry(_settingsWrapper, MessengerInstance)
            _doseRateTimeBaseSettingsEntry = New DoseRateTimeBaseSettingsEntry(_settingsWrapper, MessengerInstance)
            _doseScalingSettingsEntry = New DoseScalingSettingsEntry(_settingsWrapper, MessengerInstance)
            _unitPositionSettingsEntry = New UnitPositionSettingsEntry(_settingsWrapper, MessengerInstance)
            _preferredVoltageTypeSettingsEntry = New PreferredVoltageTypeSettingsEntry(_settingsWrapper, MessengerInstance)
            _dapAreaUnitSettingsEntry = New DapAreaUnitSettingsEntry(_settingsWrapper, MessengerInstance)
            _dlpLengthUnitSettingsEntry = New DlpLengthUnitSettingsEntry(_settingsWrapper, MessengerInstance)
        End Sub

        Private Sub RegisterMessenges()
            MessengerInstance.Register(Of ShowListUnitSettingsMenuMessage)(Me, AddressOf OnShowListSettingsMenuMessage)
            MessengerInstance.Register(Of ShowMainUnitSettingsMenuMessage)(Me, AddressOf OnShowMainSettingsMenuMessage)
            MessengerInstance.Register(Of ViewLanguageChangedMessage)(Me, AddressOf OnViewLanguageChangedMessage)
        End Sub

        Private Sub OnViewLanguageChangedMessage(msg As ViewLanguageChangedMessage)
            ' Every entry field is replaced by a new instance. The menu currently shown is rebuilt
            ' at once from the new fields.
            Dim showsListMenu = Settings.Contains(_doseScalingSettingsEntry)
            InitSettings()
            If showsListMenu Then
                BuildListSettingsMenu()
            Else
                BuildMainSettingsMenu()
            End If
            ' The collection instance has not changed, but raising the property makes bindings
            ' read it again together with the rebuilt entries.
            RaisePropertyChanged(NameOf(Settings))
        End Sub

        Private Sub BuildMainSettingsMenu()
            ' The title is read from resources on every build, so a rebuild after a language
            ' change takes whatever the resources return at that moment.
            Title = My.Resources.ViewModelResources.SettingsMenuViewModelMatrixTitle
            Settings.Clear()
            ' The main layout leaves out scaling and unit position.
            Settings.Add(_doseUnitSettingsEntry)
            Settings.Add(_doseRateTimeBaseSettingsEntry)
            Settings.Add(_dapAreaUnitSettingsEntry)
            Settings.Add(_dlpLengthUnitSettingsEntry)
            Settings.Add(_preferredVoltageTypeSettingsEntry)
        End Sub

        Private Sub BuildListSettingsMenu()
            Title = My.Resources.ViewModelResources.SettingsMenuViewModelListTitle
            Settings.Clear()
            ' The list layout adds scaling right after the dose unit and unit position just before
            ' the voltage type.
            Settings.Add(_doseUnitSettingsEntry)
            Settings.Add(_doseScalingSettingsEntry)
            Settings.Add(_doseRateTimeBaseSettingsEntry)
            Settings.Add(_dapAreaUnitSettingsEntry)
            Settings.Add(_dlpLengthUnitSettingsEntry)
            Settings.Add(_unitPositionSettingsEntry)
            Settings.Add(_preferredVoltageTypeSettingsEntry)
        End Sub

        Private Sub OnShowMainSettingsMenuMessage(msg As ShowMainUnitSettingsMenuMessage)
            BuildMainSettingsMenu()
        End Sub

        Private Sub OnShowListSettingsMenuMessage(msg As ShowListUnitSettingsMenuMessage)
            BuildListSettingsMenu()
        End Sub

        Private _isDisposed As Boolean

        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Later calls return here, so the entries are disposed at most once.
            If _isDisposed Then
                Return
            End If

            If disposing Then
                ' Unregister(Me) drops all three message registrations at once, so no menu switch
                ' or language change reaches a disposed instance.
                MessengerInstance.Unregister(Me)
                _doseUnitSettingsEntry.Dispose()
                _doseRateTimeBaseSettingsEntry.Dispose()
                _doseScalingSettingsEntry.Dispose()
                _unitPositionSettingsEntry.Dispose()
                _preferredVoltageTypeSettingsEntry.Dispose()
            End If

            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
