' Lets the user save the currently open measurement session as a raw file, then shows that file in
' Windows Explorer. The save command asks other listeners for the current session through the
' messenger. If none answers, it shows a toast telling the user to open a session first. Otherwise
' it proposes a file name, shows a save dialog, saves, announces the change and opens the folder.
' The close command only sends a message asking for the dialog to close.
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.FileDialog
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Update
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Namespace ViewModels.AppMenu

    Public Class ShareRawSessionViewModel
        Inherits ViewModelBase

        Private _processStarter As IStartAProcess
        Private _saveFileDialogFactory As ISaveFileDialogFactory
        Private _fileSystem As IFileSystem


        Public ReadOnly Property CloseDialogCommand As RelayCommand

        Public ReadOnly Property SaveRawSessionCommand As RelayCommand

        Public ReadOnly Property WebsiteAccessor As WebsiteAccessor

        Public Sub New(
            messenger As IMessenger,
            processStarter As IStartAProcess,
            saveFileDialogFactory As ISaveFileDialogFactory,
            fileSystem As IFileSystem
        )
            MyBase.New(messenger)

            _processStarter = processStarter
            _saveFileDialogFactory = saveFileDialogFactory
            _fileSystem = fileSystem
            _WebsiteAccessor = New WebsiteAccessor(_processStarter)

            _CloseDialogCommand = New RelayCommand(AddressOf OnCloseDialogCommand)
            _SaveRawSessionCommand = New RelayCommand(AddressOf OnSaveRawSessionCommand)
        End Sub
        Private Sub ShowToast()
            MessengerInstance.Send(New ShowToastMessage(New ToastInfo(
                ViewModelResources.Toast_ToShareASessionFirstOpenIt_Title,
                ViewModelResources.Toast_ToShareASessionFirstOpenIt_Message,
                ToastClosingMode.WithUserConfirmation()
            )))
        End Sub
        Private Function RequestSaveFileLocationFromUser(session As MeasurementSession) As String
            ' The saver packs raw data only into a .rawgold3 file.
            Dim newFileName = System.Text.RegularExpressions.Regex.Replace(FileExtensionConverter.ConvertWhenYukonOrLegacySession(SessionFileNameProposer.GetNewFileName(session)), "\.agold3$", "") & ".rawgold3"
            Dim saveFileDialog = _saveFileDialogFactory.Create(
                ViewModelResources.SaveSessionDialogTitle,
                ViewModelResources.FileDialogFilterRawAG3Session,
                newFileName
            )
            ' A cancelled dialog yields an empty string, which the save command treats as "stop
            ' without saving".
            If Not saveFileDialog.ShowDialog() Then
                Return ""
            End If

            Return saveFileDialog.FileName

        End Function
        Private Sub OpenFileLocation(fileName As String)
            ' Explorer's "/select," switch opens the containing folder with the file highlighted,
            ' and the quotes keep paths with spaces together as one argument.
            Dim arguments = "/select, """ & fileName & """"
            _processStarter.Start("explorer.exe", arguments)
        End Sub

        Private Sub OnCloseDialogCommand()
            MessengerInstance.Send(New CloseShareRawSessionDialogMessage())
        End Sub

        Private Async Sub OnSaveRawSessionCommand()
            Dim session As MeasurementSession = Nothing
            ' The session is captured through the callback, so it is set only if a recipient
            ' invokes it during Send; otherwise it stays Nothing and the toast branch runs.
            MessengerInstance.Send(New AnnounceCurrentSessionAndMeasurementMessage(
                    Sub(s, m)
                        session = s
                    End Sub
                ))

            If session Is Nothing Then
                ShowToast()
                Return
            End If

            Dim fileName = RequestSaveFileLocationFromUser(session)
            If String.IsNullOrEmpty(fileName) Then
                Return
            End If

            ' Explorer opens only when the saver reports success; a false result ends the command
            ' silently.
            If Await SaveSessionWithFileName(session, fileName) Then
                OpenFileLocation(fileName)
            End If

        End Sub
        Private Async Function SaveSessionWithFileName(session As MeasurementSession, fileName As String) As Task(Of Boolean)

            Dim success = Await SessionSaver.SaveSessionAsOrCancelAsync(_fileSystem, session, fileName)

            If success Then
                ' Other listeners are told about the session only after a successful save, so a
                ' failed or cancelled save changes nothing they track.
                MessengerInstance.Send(New SessionChangedMessage(session))
            End If

            Return success

        End Function
    End Class

End Namespace
