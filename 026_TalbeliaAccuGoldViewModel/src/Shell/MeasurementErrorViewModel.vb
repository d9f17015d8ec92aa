' Shows whether the selected measurement is in a bad health state and the error message for it. It
' follows the model's measurement/profile pair. When the pair reports a new Measurement, it moves
' its state-change handler from the old measurement to the new one and recomputes its state. A
' state change to Done triggers another recompute, queued on the UI dispatcher.
Imports GalaSoft.MvvmLight
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Converters
Imports GalaSoft.MvvmLight.Threading

Namespace Shell

    Public Class MeasurementErrorViewModel
        Inherits ViewModelBase

#Region "Private Fields"

        Private Const _isErrorVisiblePropertyName = "IsErrorVisible"
        Private Const _errorTextPropertyName = "ErrorText"

        Private _isErrrorVisible As Boolean
        Private _errorText As String

        ''' <summary>
        ''' Source of the selected measurement; its PropertyChanged drives re-hooking and state
        ''' updates.
        ''' </summary>
        Private WithEvents _pair As MeasurementDisplayProfilePair

        Private _errorMessageConverter As New MeasurementToErrorMessage

        Private _selectedMeasurement As SingleMeasurement
        ''' <summary>
        ''' Kept in a field so the same delegate instance is added to and removed from each
        ''' measurement's MeasurementStateChanged event.
        ''' </summary>
        Private _selectedMeasurementStateChangedDelegate As EventHandler(Of MeasurementStateChangedEventArgs)

#End Region

#Region "Properties"

        Public Property IsErrorVisible As Boolean
            Get
                Return _isErrrorVisible
            End Get
            Private Set(ByVal value As Boolean)
                ' Notifies bindings only when the value actually changes.
                If value <> _isErrrorVisible Then
                    _isErrrorVisible = value

                    RaisePropertyChanged(_isErrorVisiblePropertyName)
                End If
            End Set
        End Property
        Public Property ErrorText As String
            Get
                Return _errorText
            End Get
            Private Set(ByVal value As String)
                If value <> _errorText Then
                    _errorText = value

                    RaisePropertyChanged(_errorTextPropertyName)
                End If
            End Set
        End Property

#End Region

#Region "Konstructoren"

        ''' <summary>
        ''' The delegate is created before Init because Init hooks the current measurement with it;
        ''' design mode sets the fields directly without notifications.
        ''' </summary>
        Public Sub New()
            _selectedMeasurementStateChangedDelegate = AddressOf OnSelectedMeasurementStateChanged
            If IsInDesignMode Then
                InitDesignTime()
                Return
            Else
                Init()
            End If
        End Sub

#End Region

        Private Sub InitDesignTime()
            _isErrrorVisible = True
            _errorText = "Dummy Error!"
        End Sub

        Private Sub Init()
            Dim model = ViewModelLocator.Model
            _pair = model.Pair
            ' Hooks the measurement selected at construction and computes the initial state, the
            ' same path a later selection change takes.
            OnSelectedMeasurementChanged()
        End Sub

        Private Sub UpdateState()
            If _pair.Measurement Is Nothing Then
                ClearState()
            Else
                UpdateStateFromCurrentMeasurement()
            End If
        End Sub

        Private Sub ClearState()
            IsErrorVisible = False
            ErrorText = String.Empty
        End Sub

        Private Sub UpdateStateFromCurrentMeasurement()
            ' Visible only for Bad health, but ErrorText is always taken from the converter, which
            ' is called with the measurement and Nothing for its other three arguments.
            IsErrorVisible = _pair.Measurement.MeasurementHealth = MeasurementHealth.Bad
            ErrorText = _errorMessageConverter.Convert(_pair.Measurement, Nothing, Nothing, Nothing)
        End Sub

#Region "Selected Measurement Things"

        ''' <summary>
        ''' PropertyChanged-Handler for the MeasurementDisplayProfilePair
        ''' Updates the State of the ViewModel
        ''' </summary>
        ''' <param name="sender">The Pair</param>
        ''' <param name="e">The PropertyChangedEventArgs</param>
        Private Sub _pair_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _pair.PropertyChanged
            ' Only a change of the pair's Measurement property is handled; other property changes
            ' are ignored.
            Select Case e.PropertyName
                Case "Measurement"
                    OnSelectedMeasurementChanged()
            End Select
        End Sub

        Private Sub OnSelectedMeasurementChanged()
            OnSelectedMeasurementChangedEventHandling()
            UpdateState()
        End Sub

        ''' <summary>
        ''' Updates the EventHandler for a new selected Measurement
        ''' </summary>
        Private Sub OnSelectedMeasurementChangedEventHandling()
            ' Reset EventHandler
            If Not (_selectedMeasurement Is Nothing) Then
                ' Unhooks the previous measurement first, so its later state changes no longer
                ' update this view model.
                RemoveHandler _selectedMeasurement.MeasurementStateChanged, _selectedMeasurementStateChangedDelegate
            End If

            ' Set new Measurement and set EventHandler
            _selectedMeasurement = _pair.Measurement
            If Not (_selectedMeasurement Is Nothing) Then
                AddHandler _selectedMeasurement.MeasurementStateChanged, _selectedMeasurementStateChangedDelegate
            End If
        End Sub

        ''' <summary>
        ''' Updates the State
        ''' </summary>
        Private Sub OnSelectedMeasurementStateChanged(ByVal sender As Object, ByVal e As MeasurementStateChangedEventArgs)
            ' Only the change to Done matters; UpdateState is queued on the UI dispatcher and
            ' reads _pair.Measurement when it runs, so it reflects whatever is selected by then.
            If e.NewState = MeasurementState.Done Then
                UIDispatcherLocator.UIDispatcher.BeginInvoke(
                    Sub()
                        UpdateState()
                    End Sub)
            End If
        End Sub

#End Region
    End Class

End Namespace
