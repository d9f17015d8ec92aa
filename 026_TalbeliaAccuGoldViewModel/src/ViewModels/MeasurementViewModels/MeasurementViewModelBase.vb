' Base class for the measurement pages. The constructor gives each instance a MeasurementHeader
' built with Nothing, and Header raises PropertyChanged on every assignment, so a bound header
' refreshes when a subclass replaces it.
Option Strict On
Option Explicit On
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Header

Namespace ViewModels.MeasurementViewModels
    Public MustInherit Class MeasurementViewModelBase
        Inherits ContentViewModelBase

        Private _header As HeaderBase

        Public Overrides Property Header As HeaderBase
            Get
                Return _header
            End Get
            Set(value As HeaderBase)
                _header = value
                RaisePropertyChanged("Header")
            End Set
        End Property

        Public Sub New(messenger As IMessenger)
            MyBase.New(messenger)
            Header = New MeasurementHeader(Nothing)
        End Sub


    End Class
End Namespace
