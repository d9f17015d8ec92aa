''' <summary>
''' It sets where the unit text is shown, at the header or at the value.
''' </summary>
Public Enum UnitPosition
    AtHeader
    AtValue
End Enum
