''' <summary>
''' Time base used for displayed values: seconds, minutes or hours.
''' </summary>
Public Enum TimeBase
    Seconds
    Minutes
    Hours
End Enum
