' Backs an export options dialog around an ExportSettings object loaded from the last saved
' settings. The model's two enum choices are exposed as groups of boolean properties, one per
' option, suited to radio-button bindings. Each of the three commands writes the chosen
' ExportAction into the model and sends CloseDialogMessage. The copy and CSV commands save the
' settings first, while cancel does not, and Model remains readable with its Action after the
' dialog closes.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging

Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Dialogs

Public Class ExportDialogViewModel
    Inherits ViewModelBase

#Region " Members "

    Private _model As ExportSettings

    Private _copyToClipboardCommand As RelayCommand
    Private _writeToCsvCommand As RelayCommand
    Private _cancelCommand As RelayCommand

#End Region

#Region " Properties "

    Public ReadOnly Property Model As ExportSettings
        Get
            Return _model
        End Get
    End Property

    ''' <summary>
    ''' This passes straight through to the model and raises no change notification.
    ''' </summary>
    Public Property IncludeHeader As Boolean
        Get
            Return _model.IncludeHeader
        End Get
        Set(value As Boolean)
            _model.IncludeHeader = value
        End Set
    End Property

    Public Property IsExportSubsetProfileEnabled As Boolean
        Get
            Return _model.ExportSubset = ExportSubset.Profile
        End Get
        Set(value As Boolean)
            ' A False value leaves the model unchanged, because in a radio group the deselected
            ' button also reports False. Only True selects an option, and all three flags are then
            ' re-announced so that every binding re-reads the single enum value.
            If value Then _model.ExportSubset = ExportSubset.Profile
            UpdateExportSubsetOptions()
        End Set
    End Property

    Public Property IsExportSubsetAllWithResultsEnabled As Boolean
        Get
            Return _model.ExportSubset = ExportSubset.AllWithResults
        End Get
        Set(value As Boolean)
            If value Then _model.ExportSubset = ExportSubset.AllWithResults
            UpdateExportSubsetOptions()
        End Set
    End Property

    Public Property IsExportSubsetAllPossibleEnabled As Boolean
        Get
            Return _model.ExportSubset = ExportSubset.AllPossible
        End Get
        Set(value As Boolean)
            If value Then _model.ExportSubset = ExportSubset.AllPossible
            UpdateExportSubsetOptions()
        End Set
    End Property

    ''' <summary>
    ''' The three flags are views of one enum value, so a single change alters all of them; for
    ''' example, choosing AllPossible while Profile is selected makes the Profile getter return
    ''' False.
    ''' </summary>
    Private Sub UpdateExportSubsetOptions()
        RaisePropertyChanged("IsExportSubsetProfileEnabled")
        RaisePropertyChanged("IsExportSubsetAllWithResultsEnabled")
        RaisePropertyChanged("IsExportSubsetAllPossibleEnabled")
    End Sub

    Public Property IsFormatCurrentSystemEnabled As Boolean
        Get
            Return _model.ExportFormat = ExportFormatting.CurrentSystemSetting
        End Get
        Set(value As Boolean)
            ' The same rule applies as for the subset flags: only True changes the model, and both
            ' format flags are re-announced.
            If value Then _model.ExportFormat = ExportFormatting.CurrentSystemSetting
            UpdateExportFormatOptions()
        End Set
    End Property

    Public Property IsFormatInternationalEnabled As Boolean
        Get
            Return _model.ExportFormat = ExportFormatting.International
        End Get
        Set(value As Boolean)
            If value Then _model.ExportFormat = ExportFormatting.International
            UpdateExportFormatOptions()
        End Set
    End Property

    Private Sub UpdateExportFormatOptions()
        RaisePropertyChanged("IsFormatCurrentSystemEnabled")
        RaisePropertyChanged("IsFormatInternationalEnabled")
    End Sub

    Public ReadOnly Property CopyToClipboardCommand As RelayCommand
        Get
            Return _copyToClipboardCommand
        End Get
    End Property

    Public ReadOnly Property WriteToCsvCommand As RelayCommand
        Get
            Return _writeToCsvCommand
        End Get
    End Property

    Public ReadOnly Property CancelCommand As RelayCommand
        Get
            Return _cancelCommand
        End Get
    End Property

#End Region

#Region " Constructor "

    Public Sub New()
        ' The command lambdas read _model only when they run, so creating them before the model is
        ' loaded is harmless.
        InitCommands()
        InitModel()
    End Sub

    Private Sub InitCommands()

        ' This shared close action is the last step of every command.
        Dim Close As New Action(Sub()
                                    Messenger.Default.Send(New CloseDialogMessage())
                                End Sub)

        _copyToClipboardCommand = New RelayCommand(Sub()
                                                       _model.Action = ExportAction.CopyToClipboard
                                                       _model.Save()
                                                       Close()
                                                   End Sub)

        _writeToCsvCommand = New RelayCommand(Sub()
                                                  _model.Action = ExportAction.WriteToCsv
                                                  _model.Save()
                                                  Close()
                                              End Sub)

        _cancelCommand = New RelayCommand(Sub()
                                              ' Cancel skips Save, so changes made in the dialog
                                              ' stay on _model but the stored settings are left as
                                              ' they were.
                                              _model.Action = ExportAction.Cancel
                                              Close()
                                          End Sub)

    End Sub

    Private Sub InitModel()
        _model = ExportSettings.GetLastSettings()
    End Sub


#End Region

End Class

End Namespace
