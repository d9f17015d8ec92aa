Namespace Units

    ''' <summary>
    ''' Decimal prefixes by their power of ten; callers spell some of them in more than one way.
    ''' </summary>
    Public Enum MetricPrefix
        Micro = -6
        Milli = -3
        kMilli = -3
        None = 0
        One = 0
        Kilo = 3
        kKilo = 3
    End Enum

End Namespace
