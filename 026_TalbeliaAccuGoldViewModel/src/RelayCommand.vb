' A generic ICommand that forwards to an Action(Of T) and an optional Predicate(Of T), checking
' the parameter's runtime type first. CanExecute returns True when there is no predicate or the
' parameter is not a T. Execute quietly does nothing for a parameter that is not a T.
' CanExecuteChanged fires only when RaiseCanExecuteChanged is called.
Imports System.Windows.Input

''' <summary>
''' An ICommand implementation catching all parameter types in the Execute method and the CanExecute method.
''' If the CanExecute-Evaluation fails the Execute method will not be called at all.
''' </summary>
Public Class RelayCommand(Of T)
    Implements ICommand
    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
#Region "Fields"
    Private ReadOnly _canExecute As Predicate(Of T)
    Private ReadOnly _execute As Action(Of T)
#End Region
#Region "Constructors"
    Public Sub New(ByVal execute As Action(Of T))
        Me.New(execute, Nothing)
    End Sub
    Public Sub New(ByVal execute As Action(Of T), ByVal canExecute As Predicate(Of T))
        ' A null action is rejected here, so Execute never has to check it; a Nothing canExecute
        ' means the command can always execute.
        If execute Is Nothing Then Throw New ArgumentNullException("execute")
        _execute = execute
        _canExecute = canExecute
    End Sub
#End Region
#Region "ICommand Members"
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        If _canExecute Is Nothing Then Return True
        ' Nothing is passed straight to the predicate, because TypeOf Nothing Is T is False and
        ' the type check below would skip it.
        If parameter Is Nothing Then Return _canExecute(Nothing)
        If ParameterCanBeCasted(parameter) Then
            Return _canExecute(DirectCast(parameter, T))
        End If
        ' A parameter of some other type bypasses the predicate and counts as executable.
        Return True
    End Function
    Protected Function ParameterCanBeCasted(ByVal parameter As Object) As Boolean
        Return TypeOf parameter Is T
    End Function
    Public Overridable Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        ' TypeOf Nothing Is T is False, so a Nothing parameter never reaches the action, even
        ' though CanExecute hands Nothing to the predicate.
        If ParameterCanBeCasted(parameter) Then _execute(DirectCast(parameter, T))
    End Sub
    Public Sub RaiseCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
    End Sub
#End Region
End Class
