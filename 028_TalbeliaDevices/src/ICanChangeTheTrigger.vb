' Defines the contract for devices whose trigger source can be chosen from an observable list and
' which report a reset through an event. TriggerSourceEventArgs carries the trigger source value,
' fixed at construction.
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' An interface implemented by devices that can change their trigger.
''' </summary>
Public Interface ICanChangeTheTrigger

    Event TriggerSourceWasReset As EventHandler(Of TriggerSourceEventArgs)
    Property TriggerSource As TriggerSource
    ReadOnly Property TriggerSources As ObservableCollection(Of TriggerSource)

    ReadOnly Property CanChangeTriggerSettings As Boolean

End Interface

Public Class TriggerSourceEventArgs
    Inherits EventArgs

    Public Sub New(theTriggerSourceValue As TriggerSource)
        TriggerSource = theTriggerSourceValue
    End Sub

    Public ReadOnly Property TriggerSource As TriggerSource
End Class
