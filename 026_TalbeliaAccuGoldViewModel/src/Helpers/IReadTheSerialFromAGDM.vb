' Starts an asynchronous serial read and reports its progress through StateChanged events.
Namespace Helpers
Public Interface IReadTheSerialFromAGDM
    Sub ReadSerialAsync()
    Event StateChanged As EventHandler(Of AGDMSerialStateChangedEventArgs)
End Interface
End Namespace
