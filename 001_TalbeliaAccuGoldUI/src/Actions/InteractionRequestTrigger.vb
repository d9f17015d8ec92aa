Imports System.Windows.Interactivity

Namespace Actions
    ''' <summary>
    ''' The event is looked up by name on the source object, so the source must expose an event
    ''' called "Raised".
    ''' </summary>
    Public Class InteractionRequestTrigger
        Inherits EventTrigger

        ''' <summary>
        ''' The event property on InteractionRequest which raise an InteractionRequestedEventArg
        ''' </summary>
        Private Const RaisedEventName As String = "Raised"

        ''' <summary>
        ''' Returns the RaisedEventName which is the event it is looking for in GetEventName()
        ''' Meant to look for, and listen to, the RaisedEvent on InteractionRequest
        ''' </summary>
        ''' <returns>RaisedEventName</returns>
        Protected Overrides Function GetEventName() As [String]

            Return RaisedEventName
        End Function
    End Class
End Namespace
