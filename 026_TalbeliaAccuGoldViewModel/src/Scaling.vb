''' <summary>
''' Prefix scaling for displayed values: micro, milli, or none.
''' </summary>
Public Enum Scaling
    Micro
    Milli
    None
End Enum
