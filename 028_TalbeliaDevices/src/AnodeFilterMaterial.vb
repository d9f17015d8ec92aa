''' <summary>
''' Enumerates anode and filter materials; Unknown is the zero default and the materials are
''' numbered 1 to 7.
''' </summary>
Public Enum AnodeFilterMaterial
    Unknown = 0
    Mo      '1
    Rh      '2
    W       '3
    Al      '4
    Ag      '5
    Pd      '6
    Cu      '7
End Enum
