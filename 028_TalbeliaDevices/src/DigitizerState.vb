''' <summary>
''' Enumerates digitizer states, with Undefined as the zero default; Error is bracketed because it
''' is a VB keyword.
''' </summary>
Public Enum DigitizerState
    Undefined
    Init
    Wait
    Command
    ZeroInit
    ZeroRefine
    ZeroStabilize
    RadiationMeasurement
    [Error]
End Enum
