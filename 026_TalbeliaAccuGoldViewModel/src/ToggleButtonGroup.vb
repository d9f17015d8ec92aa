Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight


''' <summary>
''' A managed group of toggle buttons, of which one can be toggled at any time
''' </summary>
''' <typeparam name="T"></typeparam>
Public Class ToggleButtonGroup(Of T)
    Inherits ViewModelBase

    Private ReadOnly _buttonsInt As New ObservableCollection(Of ToggleButtonUICommand)
    Private ReadOnly _buttons As New ReadOnlyObservableCollection(Of ToggleButtonUICommand)(_buttonsInt)

    ''' <summary>
    ''' Maps each key to its button. Buttons keeps insertion order for display.
    ''' </summary>
    Private ReadOnly _dict As New Dictionary(Of T, ToggleButtonUICommand)

    ''' <summary>
    ''' The toggle buttons of the group
    ''' </summary>
    Public ReadOnly Property Buttons As ReadOnlyObservableCollection(Of ToggleButtonUICommand)
        Get
            Return _buttons
        End Get
    End Property

    ''' <summary>
    ''' Removes all toggle buttons from the group
    ''' </summary>
    Public Sub Clear()
        _buttonsInt.Clear()
        _dict.Clear()
    End Sub

    ''' <summary>
    ''' Adds a toggle button to the group.
    ''' </summary>
    ''' <param name="key">key to be associated with the toggle button</param>
    ''' <param name="button">toggle button itself</param>
    Public Sub Add(key As T, button As ToggleButtonUICommand)
        _buttonsInt.Add(button)

        ' Dictionary.Add throws on a key that is already present, so each key may be added only
        ' once.
        _dict.Add(key, button)
    End Sub

    ''' <summary>
    ''' Toggles one button and untoggles all others
    ''' </summary>
    ''' <param name="key">key associated with the button intended to be toggled</param>
    Public Sub Toggle(key As T)
        ' All buttons are cleared first, so an unknown key leaves no button checked.
        UntoggleAll()
        If (_dict.ContainsKey(key)) Then
            _dict(key).IsChecked = True
        End If
    End Sub

    Private Sub UntoggleAll()
        For Each button In _buttons
            button.IsChecked = False
        Next
    End Sub
End Class
