' Relay commands that carry a RelayCommandTracker built from a class name and a command name.
' Execute runs the base command's action first and calls the tracker afterwards. The generic
' variant passes its canExecute through as a delegate to Func.Invoke. RelayCommandTracker captures
' the current tracker from TrackRegulator once, when it is constructed.
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract

Namespace Helpers.Tracking
    Public Class TrackingRelayCommand : Inherits GalaSoft.MvvmLight.CommandWpf.RelayCommand

        Friend ReadOnly CommandTracker As RelayCommandTracker

        Public Sub New(execute As Action, canExecute As Func(Of Boolean), className As String, commandName As String)
            MyBase.New(execute, canExecute)
            CommandTracker = New RelayCommandTracker(className, commandName)
        End Sub

        Public Sub New(execute As Action, className As String, commandName As String)
            MyBase.New(execute)
            CommandTracker = New RelayCommandTracker(className, commandName)
        End Sub

        Public Overrides Sub Execute(parameter As Object)
            MyBase.Execute(parameter)
            ' Runs after the action, so an exception from the action skips this call.
            CommandTracker.Execute()
        End Sub
    End Class

    Public Class TrackingRelayCommand(Of T) : Inherits RelayCommand(Of T)

        Friend ReadOnly CommandTracker As RelayCommandTracker

        Public Sub New(execute As Action(Of T), canExecute As Func(Of T, Boolean), className As String, commandName As String)
            ' AddressOf canExecute.Invoke turns the Func(Of T, Boolean) into the delegate type
            ' that the base constructor takes.
            MyBase.New(execute, AddressOf canExecute.Invoke)
            CommandTracker = New RelayCommandTracker(className, commandName)
        End Sub

        Public Sub New(execute As Action(Of T), className As String, commandName As String)
            MyBase.New(execute)
            CommandTracker = New RelayCommandTracker(className, commandName)
        End Sub

        Public Overrides Sub Execute(parameter As Object)
            MyBase.Execute(parameter)
            CommandTracker.Execute()
        End Sub
    End Class

    Friend Class RelayCommandTracker

        Private _name As String
        Friend Tracker As ITrackUserInteractions

        Public Sub New(className As String, commandName As String)
            ' Captured once per command. A later change to TrackRegulator.CurrentTracker does not
            ' reach commands that already exist.
            Tracker = TrackRegulator.CurrentTracker
            InitName(className, commandName)
        End Sub

        Friend Sub Execute()
        End Sub

        Private Sub InitName(className As String, commandName As String)
            ' For example, "MainViewModel" and "Save" give "MainViewModel.Save".
            _name = className & "." & commandName
        End Sub
    End Class
End Namespace
