Imports GalaSoft.MvvmLight.Command

''' <summary>
''' A toggle button class capable of being used as a binding command for UI elements, also providing whether it's toggled
''' </summary>
Public Class ToggleButtonUICommand
    Inherits UICommand

    ''' <summary>
    ''' Must equal the property name, because bindings match the raised name against it.
    ''' </summary>
    Public Const IsCheckedPropertyName As String = "IsChecked"

    Private _isChecked As Boolean

    ''' <summary>
    ''' Whether the button is toggled
    ''' </summary>
    Public Property IsChecked As Boolean
        Get
            Return _isChecked
        End Get
        Set(value As Boolean)
            _isChecked = value
            ' Raised on every set, even when the value does not change.
            RaisePropertyChanged(IsCheckedPropertyName)
        End Set
    End Property

    ''' <summary>
    ''' Creates an instance of the ToggleButtonUICommand with default values
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates an instance of the ToggleButtonUICommand with a command and values
    ''' </summary>
    ''' <param name="command">command executed when the button is pressed</param>
    ''' <param name="label">label used for the button</param>
    ''' <param name="tooltip">the tooltip of this command</param>
    ''' <param name="isVisible">wheter the button should be visible</param>
    ''' <param name="isChecked">whether the button is initially checked</param>
    Public Sub New(command As RelayCommand, label As String, tooltip As String, isVisible As Boolean, isChecked As Boolean)
        Me.Command = command
        Me.Label = label
        Me.Tooltip = tooltip
        Me.IsVisible = isVisible
        ' Goes through the property, so creating a button with isChecked also raises a change
        ' notification.
        Me.IsChecked = isChecked
    End Sub
End Class
