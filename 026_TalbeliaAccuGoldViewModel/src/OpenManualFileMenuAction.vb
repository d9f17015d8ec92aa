' Opens the manual from the SetupContent folder beside the executing assembly. It prefers the file
' named for the current display language and falls back to a default file. The path is recomputed
' on every CanExecute and Execute, and a language-change message triggers a re-evaluation.
Imports System.IO.Abstractions

Imports GalaSoft.MvvmLight.Messaging

Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages

Public Class OpenManualFileMenuAction
    Inherits OpenFileMenuAction

    Private Shared ReadOnly _basePath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\SetupContent\"
    Private Shared ReadOnly _defaultFile = "Accu-Gold3_manual.pdf"

    Public Sub New(processStarter As IStartAProcess, callBefore As Action, exceptionHandler As Action(Of Exception), actionName As String)
        Me.New(New FileSystem(), processStarter, callBefore, exceptionHandler, actionName)
    End Sub

    Public Sub New(fileSystem As IFileSystem, processStarter As IStartAProcess, callBefore As Action, exceptionHandler As Action(Of Exception), actionName As String)
        MyBase.New(String.Empty, fileSystem, processStarter, callBefore, exceptionHandler, actionName)
        ' Registers with Messenger.Default rather than through a constructor argument.
        Messenger.Default.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnViewLanguageChangedMessage)
    End Sub

    Private Sub OnViewLanguageChangedMessage(ByVal msg As DisplayLanguageChangedMessage)
        RaiseCanExecuteChanged()
    End Sub

    Protected Overrides Sub InternalExecute(parameter As Object)
        ChangeToCurrentLanguageFilePathIfAvailable(parameter)
        MyBase.InternalExecute(parameter)
    End Sub

    Private Sub ChangeToCurrentLanguageFilePathIfAvailable(parameter As Object)
        TargetFilePath = _basePath & My.Resources.ViewModelResources.MainMenu_Manual_FileName
        ' Calls the base check directly, because calling this class's override would recurse back
        ' into this method. If the localized name points to a missing file, the default manual is
        ' chosen; if that is missing too, the command stays disabled.
        If Not MyBase.InternalCanExecute(parameter) Then
            TargetFilePath = _basePath & _defaultFile
        End If
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        ChangeToCurrentLanguageFilePathIfAvailable(parameter)
        Return MyBase.InternalCanExecute(parameter)
    End Function
End Class
