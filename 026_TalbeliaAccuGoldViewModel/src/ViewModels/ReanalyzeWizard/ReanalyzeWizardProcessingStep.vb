' Shows the non-cancellable middle step of the reanalysis wizard, where the user sees progress
' text while raw data is reanalyzed. Selecting the step starts a background task that moves
' ProcessText through three localized states, one second apart, and sets each one on the UI
' thread. The text sequence is driven by a timer only and is not tied to the real work. Moving on
' depends solely on ReanalizingRawDataFinishedMessage, which makes the step run its own next-step
' command.
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.ReanalyzeWizard

    Public Class ReanalyzeWizardProcessingStep
        Inherits WizardStepViewModelBase

        Private ReadOnly _reanalyzeWizard As ReanalyzeWizardViewModel
        Private _processText As String

        Public Sub New(ByVal container As INavigateAWizard, ByVal reanalyzeWizard As ReanalyzeWizardViewModel, ByVal messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
            MyBase.New(container, messenger)

            _reanalyzeWizard = reanalyzeWizard

            ' The initial text matches the first state that StartProcessing sets, so the label
            ' shows the same value before and after selection.
            _processText = My.Resources.ViewModelResources.ReanalyzeWizardDialog_ProcessingStep_ProcessingState


            ' Because the handler is registered in the constructor, the step reacts to a finished
            ' message even when it is not the current step.
            MessengerInstance.Register(Of ReanalizingRawDataFinishedMessage)(Me, AddressOf OnReanalizingRawDataFinishedMessage)
        End Sub

        Public Overrides ReadOnly Property StepTitle As String
            Get
                Return My.Resources.ViewModelResources.ReanalyzeWizardDialog_ProcessingStep_Title
            End Get
        End Property

        Public Overrides ReadOnly Property IsCancellable As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property ProcessText As String
            Get
                Return _processText
            End Get
            Set
                _processText = Value
                RaisePropertyChanged()
            End Set
        End Property

        Private Sub StartProcessing()
            ' Task.Run keeps the Thread.Sleep pauses off the UI thread, and each text change goes
            ' through CheckBeginInvokeOnUI because ProcessText raises PropertyChanged for
            ' bindings.
            System.Threading.Tasks.Task.Run(Sub()
                                                GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                                                                       ProcessText = My.Resources.ViewModelResources.ReanalyzeWizardDialog_ProcessingStep_ProcessingState
                                                                                                                   End Sub)
                                                ' After two one-second pauses, the finalize text
                                                ' appears about two seconds after selection; if the
                                                ' finished message arrives earlier, navigation
                                                ' happens whatever text is showing.
                                                System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1))

                                                GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                                                                       ProcessText = My.Resources.ViewModelResources.ReanalyzeWizardDialog_ProcessingStep_CalculationState
                                                                                                                   End Sub)
                                                System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1))

                                                GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                                                                       ProcessText = My.Resources.ViewModelResources.ReanalyzeWizardDialog_ProcessingStep_FinalizeState
                                                                                                                   End Sub)
                                            End Sub)
        End Sub

        ''' <summary>
        ''' Every selection, including a return to this step, starts a new run of the text sequence.
        ''' </summary>
        Public Overrides Sub IsSelected()
            MyBase.IsSelected()
            StartProcessing()
        End Sub

        Private Sub OnReanalizingRawDataFinishedMessage(ByVal obj As ReanalizingRawDataFinishedMessage)
            NavigateToNextStepCommand.Execute(Nothing)
        End Sub

    End Class
End Namespace
