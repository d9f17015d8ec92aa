' UI command for a button that can be checked, adding an IsChecked flag with change notification;
' the full constructor passes label, tooltip and visibility to the base and sets the initial
' checked state.
Imports System.Windows.Input

Namespace ViewModels.Device.Settings
Public Class ToggleButtonUICommand

    Inherits UICommand

    Private _isChecked As Boolean

    Public Property IsChecked As Boolean
        Get
            Return _isChecked
        End Get
        Set(value As Boolean)
            _isChecked = value
            RaisePropertyChanged("IsChecked")
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(command As ICommand, label As String, tooltip As String, visible As Boolean, checked As Boolean)
        MyBase.New(command, label, tooltip, visible)
        Me.IsChecked = checked
    End Sub

End Class
End Namespace
