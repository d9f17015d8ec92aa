' Group of toggle buttons where at most one is checked after Toggle: the non-generic base lets
' views bind Buttons without knowing the key type, and the generic class keeps the buttons in
' insertion order plus a dictionary from key to button.
Namespace ViewModels.Device.Settings
Public MustInherit Class ToggleButtonGroup
    Inherits GalaSoft.MvvmLight.ViewModelBase

    Public MustOverride ReadOnly Property Buttons As System.Collections.ObjectModel.ReadOnlyObservableCollection(Of ToggleButtonUICommand)

End Class


Public Class ToggleButtonGroup(Of T)
    Inherits ToggleButtonGroup

    Private ReadOnly _buttonsInt As New System.Collections.ObjectModel.ObservableCollection(Of ToggleButtonUICommand)
    Private ReadOnly _buttons As New System.Collections.ObjectModel.ReadOnlyObservableCollection(Of ToggleButtonUICommand)(_buttonsInt)
    Private ReadOnly _dict As New Dictionary(Of T, ToggleButtonUICommand)

    Public Overrides ReadOnly Property Buttons As System.Collections.ObjectModel.ReadOnlyObservableCollection(Of ToggleButtonUICommand)
        Get
            Return _buttons
        End Get
    End Property

    Public Sub Clear()
        _buttonsInt.Clear()
        _dict.Clear()
    End Sub

    ''' <summary>
    ''' Keys must be unique; Dictionary.Add throws ArgumentException for a key already present.
    ''' </summary>
    Public Sub Add(ByVal key As T, ByVal button As ToggleButtonUICommand)
        _buttonsInt.Add(button)
        _dict.Add(key, button)
    End Sub

    Public Sub Toggle(ByVal key As T)
        UntoggleAll()
        ' An unknown key leaves every button unchecked.
        If _dict.ContainsKey(key) Then _dict(key).IsChecked = True
    End Sub

    Private Sub UntoggleAll()
        For Each button As ToggleButtonUICommand In _buttons
            button.IsChecked = False
        Next
    End Sub

End Class
End Namespace
