' Base for menu commands that are both bindable view models and ICommand implementations. Execute
' wraps the subclass's InternalExecute with an optional pre-call, a debug log entry and exception
' routing. CanExecute asks InternalCanExecute and mirrors the answer into IsEnabled so bindings
' see it. Subclasses call RaiseCanExecuteChanged when their inputs change.
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper

Public MustInherit Class MenuAction
    Inherits ViewModelBase
    Implements ICommand

    Private Shared ReadOnly Log As New Logger("MenuViewModel")
    Private ReadOnly _callBefore As Action
    Private ReadOnly _exceptionHandler As Action(Of Exception)
    Private ReadOnly _actionName As String

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Private _isEnabled As Boolean = True
    Public Property IsEnabled As Boolean
        Get
            Return _isEnabled
        End Get
        Set(value As Boolean)
            MyBase.Set(Of Boolean)(_isEnabled, value)
        End Set
    End Property

    ''' <summary>
    ''' Without an exception handler, an exception from the action is logged.
    ''' </summary>
    Public Sub New(ByVal callBefore As Action, ByVal actionName As String)
        Me.New(callBefore, actionName, Messenger.Default)
    End Sub

    Public Sub New(ByVal callBefore As Action, ByVal actionName As String, ByVal messenger As IMessenger)
        ' The default handler logs the exception text at error level instead of letting it escape
        ' Execute.
        Me.New(callBefore, Sub(ex) Log.Log(LogLevel.Error, ex.ToString()), actionName, messenger)
    End Sub

    Public Sub New(ByVal callBefore As Action, ByVal exceptionHandler As Action(Of Exception), ByVal actionName As String)
        Me.New(callBefore, exceptionHandler, actionName, Messenger.Default)
    End Sub

    Public Sub New(ByVal callBefore As Action, ByVal exceptionHandler As Action(Of Exception), ByVal actionName As String, ByVal messenger As IMessenger)
        MyBase.New(messenger)
        _callBefore = callBefore
        _exceptionHandler = exceptionHandler
        _actionName = actionName
    End Sub

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        ' The try also covers the pre-call, so a failure there skips InternalExecute and reaches
        ' the handler too.
        Try
            If _callBefore IsNot Nothing Then _callBefore()
            Log.Log(LogLevel.Debug, "Main Menu Action: " & _actionName)
            InternalExecute(parameter)
        Catch ex As Exception
            _exceptionHandler.Invoke(ex)
        End Try
    End Sub

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        ' Storing the result through the Set helper raises PropertyChanged only when the value
        ' actually flips.
        IsEnabled = InternalCanExecute(parameter)
        Return IsEnabled
    End Function

    Protected MustOverride Sub InternalExecute(parameter As Object)

    Protected MustOverride Function InternalCanExecute(parameter As Object) As Boolean

    Protected Sub RaiseCanExecuteChanged()
        ' IsEnabled is recomputed first, so listeners that react to the event already see the
        ' updated property.
        CanExecute(Nothing)
        RaiseEvent CanExecuteChanged(Me, New EventArgs())
    End Sub
End Class
