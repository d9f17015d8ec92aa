' Lists units: two dose units (gray, röntgen) and three time units (second, minute, hour).
Namespace Shell
Public Enum Unit
    Gray
    Röntgen
    Second
    Minute
    Hour
End Enum
End Namespace
