Imports System.ComponentModel

''' <summary>
''' Implemented by devices that can perform pre-pulse exposures
''' </summary>
Public Interface ICanActivatePrePulseMode
    ''' <summary>
    ''' Read-only availability; IsPrePulseModeEnabled is the flag callers toggle.
    ''' </summary>
    ReadOnly Property IsPrePulseModeAvailable As Boolean
    Property IsPrePulseModeEnabled As Boolean
End Interface
