''' <summary>
''' Trigger modes; Automatic is listed first, so it is the default value.
''' </summary>
Public Enum YukonTriggerMode
    Automatic
    Manual
    Unknown
End Enum
