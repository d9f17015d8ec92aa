' An event trigger that runs its actions whenever the source object raises an event named Raised.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows.Interactivity

Namespace Actions
	Public Class InteractionRequestTrigger
		Inherits EventTrigger

		Protected Overrides Function GetEventName() As String
			Return "Raised"
		End Function

	End Class

End Namespace
