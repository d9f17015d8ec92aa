''' <summary>
''' Unknown = 0 is what an unset field of this type holds.
''' </summary>
Public Enum AnodeFilterMaterial

    Unknown = 0
    Mo = 1
    Rh = 2
    W = 3
    Al = 4
    Ag = 5
    Pd = 6
    Cu = 7
    Ti = 8

End Enum
