' Bindable wrapper that pairs a command with the label, tooltip and visibility a menu or button
' shows for it. Each setter stores the value and raises PropertyChanged by name, even when the
' value is unchanged. The generic subclass exposes the same command typed as a RelayCommand that
' takes a T parameter.
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf

Public Class UICommand
    Inherits ViewModelBase

    Private _isVisible As Boolean

    Private _command As ICommand
    Public Property Command As ICommand
        Get
            Return _command
        End Get
        Set(value As ICommand)
            _command = value
            RaisePropertyChanged("Command")
        End Set
    End Property

    Public Property IsVisible As Boolean
        Get
            Return _isVisible
        End Get
        Set(value As Boolean)
            _isVisible = value
            RaisePropertyChanged("IsVisible")
        End Set
    End Property

    Private _label As String
    Public Overridable Property Label As String
        Get
            Return _label
        End Get
        Set(value As String)
            _label = value
            RaisePropertyChanged("Label")
        End Set
    End Property

    Private _tooltip As String
    Public Overridable Property Tooltip As String
        Get
            Return _tooltip
        End Get
        Set(value As String)
            _tooltip = value
            RaisePropertyChanged("Tooltip")
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(command As ICommand, label As String, tooltip As String, isVisible As Boolean)
        ' Goes through the property setters so each value raises its change notification.
        Me.New()
        Me.Command = command
        Me.Label = label
        Me.Tooltip = tooltip
        Me.IsVisible = isVisible
    End Sub
End Class

Public Class UICommand(Of T)
    Inherits UICommand

    Public ReadOnly Property CommandWithParameters As RelayCommand(Of T)
        Get
            ' DirectCast throws InvalidCastException if Command has since been set to any other
            ' ICommand type, and returns Nothing when Command is Nothing.
            Return DirectCast(Command, RelayCommand(Of T))
        End Get
    End Property

    Public Sub New(command As RelayCommand(Of T), label As String, tooltip As String, isVisible As Boolean)
        MyBase.New(command, label, tooltip, isVisible)
    End Sub
End Class
