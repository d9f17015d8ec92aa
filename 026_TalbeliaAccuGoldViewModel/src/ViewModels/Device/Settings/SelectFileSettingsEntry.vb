' Settings entry made of a single select button and a selected string value; enabling or disabling
' the entry shows or hides that button.
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.LogWrapper

Namespace ViewModels.Device.Settings
Public Class SelectFileSettingsEntry

    Inherits SettingsEntryBase

    Private _selectButton As UICommand
    Private _selectedValue As ValueOfString

    Public Property SelectedValue As ValueOfString
        Get
            Return _selectedValue
        End Get
        Set(value As ValueOfString)
            _selectedValue = value
            RaisePropertyChanged("SelectedValue")
        End Set
    End Property

    Public Property SelectButton As UICommand
        Get
            Return _selectButton
        End Get
        Set(value As UICommand)
            _selectButton = value
            RaisePropertyChanged("SelectButton")
        End Set
    End Property

    ''' <summary>
    ''' SelectButton must be set before IsEnabled is used, since both accessors read _selectButton;
    ''' the setter writes only when the visibility differs.
    ''' </summary>
    Public Overrides Property IsEnabled As Boolean
        Get
            Return _selectButton.IsVisible
        End Get
        Set(value As Boolean)
            If _selectButton.IsVisible <> value Then _selectButton.IsVisible = value
        End Set
    End Property

    Public Sub New(ByVal entryGroupId As SettingsGroupId)
        ' Starts with SettingCase.Empty; the chosen value lives in SelectedValue instead.
        MyBase.New(entryGroupId, SettingCase.Empty)
    End Sub

End Class
End Namespace
