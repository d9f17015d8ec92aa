' Menu command that opens a fixed file by handing its path to an injected process starter, and is
' enabled only while that file exists. The file system can be injected for testing, and the
' shorter constructor uses the real one.
Imports System.IO.Abstractions

Imports Talbelia.AccuGold.ViewModel.Helpers

Public Class OpenFileMenuAction
    Inherits MenuAction

    Private ReadOnly _fileSystem As IFileSystem
    Private ReadOnly _processStarter As IStartAProcess

    Private _targetFilePath As String
    ''' <summary>
    ''' Protected so subclasses can point the command at a different file before the base checks or
    ''' opens it.
    ''' </summary>
    Protected Property TargetFilePath
        Get
            Return _targetFilePath
        End Get
        Set(value)
            _targetFilePath = value
        End Set
    End Property


    Public Sub New(ByVal filePath As String, ByVal processStarter As IStartAProcess, callBefore As Action, exceptionHandler As Action(Of Exception), actionName As String)
        Me.New(filePath, New FileSystem(), processStarter, callBefore, exceptionHandler, actionName)
    End Sub

    Public Sub New(ByVal filePath As String, fileSystem As IFileSystem, processStarter As IStartAProcess, callBefore As Action, exceptionHandler As Action(Of Exception), actionName As String)
        MyBase.New(callBefore, exceptionHandler, actionName)
        _fileSystem = fileSystem
        _processStarter = processStarter
        _targetFilePath = filePath
    End Sub

    Protected Overrides Sub InternalExecute(parameter As Object)
        _processStarter.Start(TargetFilePath)
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        ' Checked afresh on each query, so a file that appears later enables the command once
        ' CanExecute runs again.
        Return _fileSystem.File.Exists(TargetFilePath)
    End Function
End Class
