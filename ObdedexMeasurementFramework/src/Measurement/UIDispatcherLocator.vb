Imports System.Windows.Threading

Namespace Measurement
    ''' <summary>
    ''' The dispatcher of the user interface thread. It is the dispatcher of the thread that first
    ''' asks for it (the application's start-up thread) unless set before.
    ''' </summary>
    Public NotInheritable Class UIDispatcherLocator
        Private Sub New()
        End Sub

        Private Shared _uiDispatcher As Dispatcher

        Public Shared Property UIDispatcher As Dispatcher
            Get
                If _uiDispatcher Is Nothing Then
                    _uiDispatcher = Dispatcher.CurrentDispatcher
                End If
                Return _uiDispatcher
            End Get
            Set(value As Dispatcher)
                _uiDispatcher = value
            End Set
        End Property

        ''' <summary>
        ''' Runs the action at once on the user interface thread, else queues it there with the
        ''' given priority and returns.
        ''' </summary>
        Public Shared Sub DispatchOrNotAsync(action As Action, priority As DispatcherPriority)
            Dim dispatcher = UIDispatcher
            If dispatcher.CheckAccess() Then
                action()
            Else
                dispatcher.BeginInvoke(action, priority)
            End If
        End Sub
    End Class
End Namespace
