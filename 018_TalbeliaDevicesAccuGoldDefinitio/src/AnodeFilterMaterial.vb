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
    ' Further materials callers name, after the others so their values stay.
    Zr = 9
    Glidcop = 10
    APC = 11
    W1K06 = 12
    ' Other names callers use for the materials above.
    NotSet = Unknown
    MoK = Mo
    RhK = Rh
    WK = W
    AgK = Ag
    ZrK = Zr

End Enum
