' Exposes two commands that copy a DataGrid cell selection to the clipboard, one with column
' headers and one without, plus the one currently chosen. Both commands wrap the same
' caller-supplied copy action and differ only in the Boolean header flag they pass to it. Both
' also share the caller's can-copy predicate. Their labels and tooltips come from localized
' resources and are reloaded when the injected messenger delivers a display-language change.
Imports System.Windows.Controls
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking

Public Class ClipboardCopyViewModel
    Inherits ViewModelBase


    ''' <summary>
    ''' Receives the selected cells and True to include headers or False to leave them out; the
    ''' caller does the actual copying.
    ''' </summary>
    Private ReadOnly _copyAction As System.Action(Of IEnumerable(Of DataGridCellInfo), Boolean)

    Private _copySelectionWithHeader As UICommand(Of IEnumerable(Of DataGridCellInfo))
    Private _copySelectionWithoutHeader As UICommand(Of IEnumerable(Of DataGridCellInfo))
    Private _selectedCopyCommand As UICommand(Of IEnumerable(Of DataGridCellInfo))
    ''' <summary>
    ''' Built once in the constructor, in a fixed order: with-header first, then without-header.
    ''' </summary>
    Private _copyCommands As List(Of UICommand(Of IEnumerable(Of DataGridCellInfo)))

    Public ReadOnly Property CopyCommands As List(Of UICommand(Of IEnumerable(Of DataGridCellInfo)))
        Get
            Return _copyCommands
        End Get
    End Property

    ''' <summary>
    ''' Raises a change notification so a view can show the current choice. The value is not checked
    ''' against CopyCommands, so any command can be assigned.
    ''' </summary>
    Public Property SelectedCopyCommand As UICommand(Of IEnumerable(Of DataGridCellInfo))
        Get
            Return _selectedCopyCommand
        End Get
        Set(value As UICommand(Of IEnumerable(Of DataGridCellInfo)))
            _selectedCopyCommand = value
            RaisePropertyChanged()
        End Set
    End Property

    Public ReadOnly Property CopySelectionWithHeader As UICommand(Of IEnumerable(Of DataGridCellInfo))
        Get
            Return _copySelectionWithHeader
        End Get
    End Property

    Public ReadOnly Property CopySelectionWithoutHeader As UICommand(Of IEnumerable(Of DataGridCellInfo))
        Get
            Return _copySelectionWithoutHeader
        End Get
    End Property

    Public Sub New(copyAction As System.Action(Of IEnumerable(Of DataGridCellInfo), Boolean), canCopyFunction As Func(Of IEnumerable(Of DataGridCellInfo), Boolean), messenger As IMessenger)
        ' Passing the messenger to the base makes it MessengerInstance, which the language-change
        ' registration below uses instead of the default messenger.
        MyBase.New(messenger)

        _copyAction = copyAction

        ' The class and property names are passed to the tracking command next to the handler and
        ' the shared can-copy predicate.
        _copySelectionWithHeader = New UICommand(Of IEnumerable(Of DataGridCellInfo))(New TrackingRelayCommand(Of IEnumerable(Of DataGridCellInfo))(AddressOf OnCopyWithHeader, canCopyFunction, NameOf(ClipboardCopyViewModel), NameOf(ClipboardCopyViewModel.CopySelectionWithHeader)), My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithHeader_Content, My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithHeader_Tooltip, True)
        _copySelectionWithoutHeader = New UICommand(Of IEnumerable(Of DataGridCellInfo))(New TrackingRelayCommand(Of IEnumerable(Of DataGridCellInfo))(AddressOf OnCopyWithoutHeader, canCopyFunction, NameOf(ClipboardCopyViewModel), NameOf(ClipboardCopyViewModel.CopySelectionWithoutHeader)), My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithoutHeader_Content, My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithoutHeader_Tooltip, True)
        _copyCommands = New List(Of UICommand(Of IEnumerable(Of DataGridCellInfo)))({_copySelectionWithHeader, _copySelectionWithoutHeader})

        ' Without-header is the default. The field is set directly, so no change notification is
        ' raised during construction.
        _selectedCopyCommand = _copySelectionWithoutHeader

        ' Labels are read from resources only once, at construction. Re-reading them here keeps
        ' them in the new display language; the message contents are not used.
        MessengerInstance.Register(Of Messages.DisplayLanguageChangedMessage)(Me, Sub(msg As Messages.DisplayLanguageChangedMessage)
                                                                                     _copySelectionWithHeader.Label = My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithHeader_Content
                                                                                     _copySelectionWithHeader.Tooltip = My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithHeader_Tooltip
                                                                                     _copySelectionWithoutHeader.Label = My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithoutHeader_Content
                                                                                     _copySelectionWithoutHeader.Tooltip = My.Resources.ViewModelResources.SessionView_CopyStyleButton_WithoutHeader_Tooltip
                                                                                 End Sub)

    End Sub


    ''' <summary>
    ''' Forwards the selection to the copy action with headers included.
    ''' </summary>
    Private Sub OnCopyWithHeader(selection As IEnumerable(Of DataGridCellInfo))
        _copyAction.Invoke(selection, True)
    End Sub

    ''' <summary>
    ''' Forwards the selection to the copy action with headers left out.
    ''' </summary>
    Private Sub OnCopyWithoutHeader(selection As IEnumerable(Of DataGridCellInfo))
        _copyAction.Invoke(selection, False)
    End Sub


End Class
