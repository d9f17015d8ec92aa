''' <summary>
''' Dose units offered for display: gray, röntgen or sievert.
''' </summary>
Public Enum DoseUnit
    Gray
    Röntgen
    Sievert
End Enum
