' Holds the last step of the reanalysis wizard, which shows either the reanalyzed measurement or
' an error text. When ReanalizingRawDataFinishedMessage arrives, the step stores its measurement,
' feeds it to an embedded MeasurementMainViewModel and works out whether child measurements exist.
' If no measurement came back, it maps the message's device state to an error text instead.
' Finishing is allowed only while a measurement is stored and announces it to the rest of the
' application through CurrentMeasurementRenewed. The start command lets the user go back to the
' settings step instead.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports GalaSoft.MvvmLight.CommandWpf
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Talbelia.Devices.AccuGold
Namespace ViewModels.ReanalyzeWizard
    Public Class ReanalyzeWizardReviewResultStep
        Inherits WizardStepViewModelBase

        Private ReadOnly _reanalyzeWizard As ReanalyzeWizardViewModel
        Private ReadOnly _navigateToStartCommand As New RelayCommand(AddressOf OnNavigateToStart)
        Private _measurementViewModel As MeasurementMainViewModel
        Private _resultMeasurement As SingleMeasurement = Nothing

        Private _isErrorVisible As Boolean = False
        Private _errorMessage As String
        Public Sub New(ByVal container As INavigateAWizard, ByVal reanalyzeWizard As ReanalyzeWizardViewModel, ByVal messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
            MyBase.New(container, messenger)

            _reanalyzeWizard = reanalyzeWizard
            ' The embedded view model gets its own filter, clipboard, exporter and profile
            ' collection loaded from the profile store, but shares the wizard's settings wrapper
            ' and messenger.
            _measurementViewModel = New MeasurementMainViewModel(New BandwidthFilterViewModel(), New ViewModel.Helpers.ClipboardWrapper(), _reanalyzeWizard.SettingsWrapper, messenger, ViewingProfileCollectionViewModel.LoadFromProfileStore(New ViewModel.Helpers.MeasureProfileStore()), New RawDataExporter())
            MessengerInstance.Register(Of ReanalizingRawDataFinishedMessage)(Me, AddressOf OnReanalizingRawDataFinishedMessage)

        End Sub

        Private Sub OnReanalizingRawDataFinishedMessage(ByVal msg As ReanalizingRawDataFinishedMessage)

            ' The field is overwritten on every message, so a rerun that returns no measurement
            ' clears the earlier result and with it the permission to finish.
            _resultMeasurement = msg.Measurement

            If (_resultMeasurement IsNot Nothing) Then
                _measurementViewModel.SelectedMeasurementChanged(_resultMeasurement)
                IsErrorVisible = False
                ErrorMessage = String.Empty
                ContainsChildMeasurements = MeasurementContainsChildren()

            Else
                IsErrorVisible = True
                ' The text comes from the state map for msg.YukonState; on this path the embedded
                ' view model keeps showing whatever it showed before, and
                ' ContainsChildMeasurements keeps its previous value.
                ErrorMessage = _
                       KlondikeUiStateMapFactory.Default(msg.YukonState).GetStateTextOnly()
            End If

        End Sub

        ''' <summary>
        ''' Reads the first HasProfileRoi item of the result; a missing item or a result that is not
        ''' a ValueOfBoolean counts as no children, otherwise the stored Boolean is returned.
        ''' </summary>
        Private Function MeasurementContainsChildren() As Boolean
            Dim hasProfileRoi = _resultMeasurement.MeasurementItemCollection.Items(Definitions.ItemTypes.HasProfileRoi).FirstOrDefault()
            If (hasProfileRoi Is Nothing) Then
                Return False
            End If

            Dim hasProfileRoiVal = TryCast(hasProfileRoi.Result, ValueOfBoolean)
            If (hasProfileRoiVal Is Nothing) Then
                Return False
            End If

            Return hasProfileRoiVal.Data

        End Function
        Public ReadOnly Property MeasurementViewModel As MeasurementMainViewModel
            Get
                Return _measurementViewModel
            End Get
        End Property

        Public Overrides ReadOnly Property StepTitle As String
            Get
                Return My.Resources.ViewModelResources.ReanalyzeWizardDialog_ReviewStep_Title
            End Get
        End Property

        Private Sub OnNavigateToStart()
            _reanalyzeWizard.NavigateToStartStep()
        End Sub

        Public Overrides ReadOnly Property IsCancellable As Boolean
            Get
                Return True
            End Get
        End Property

        Public Property IsErrorVisible As Boolean
            Get
                Return _isErrorVisible
            End Get
            Set
                ' MVVM Light's Set only updates the field and raises PropertyChanged when the new
                ' value differs from the old one.
                [Set]("IsErrorVisible", _isErrorVisible, value)
            End Set
        End Property

        Public ReadOnly Property NavigateToStartCommand() As RelayCommand
            Get
                Return _navigateToStartCommand
            End Get
        End Property

        Public Property ErrorMessage As String
            Get
                Return _errorMessage
            End Get
            Set
                [Set]("ErrorMessage", _errorMessage, value)
            End Set
        End Property

        ''' <summary>
        ''' The stored result is sent only after the base class has handled the navigation.
        ''' </summary>
        Protected Overrides Sub OnNavigateToNextStep()
            MyBase.OnNavigateToNextStep()

            ' The measurement indicated by this message might be a child
            MessengerInstance.Send(Of CurrentMeasurementRenewed)(New CurrentMeasurementRenewed(_resultMeasurement))

        End Sub

        ''' <summary>
        ''' Finishing stays blocked until a finished message delivers a measurement, and is blocked
        ''' again after a message that delivers none.
        ''' </summary>
        Protected Overrides Function CanNavigateToNextStep() As Boolean
            Return _resultMeasurement IsNot Nothing
        End Function

        Private _containsChildMeasurements As Boolean

        Public Property ContainsChildMeasurements As Boolean
            Get
                Return _containsChildMeasurements
            End Get
            Set
                [Set]("ContainsChildMeasurements", _containsChildMeasurements, value)
            End Set
        End Property
    End Class
End Namespace
