' Activation contract: it stores a serial and raises SerialChanged, supplies the computer
' identifier, and checks activation keys, including keys that are valid only for a different
' product.
Imports System
Imports Talbelia.AccuGold.ViewModel.Helpers

Namespace Helpers
Public Interface IActivateAccuGold

    Event SerialChanged As EventHandler

    Sub SetSerial(serial As String)

    Function GetComputerID() As String

    Function IsValidActivationKey(ByVal activationKey As String) As Boolean

    Function IsActivationKeyOnlyValidForDifferentTalbeliaProduct(ByVal activationKey As String) As Boolean
End Interface
End Namespace
