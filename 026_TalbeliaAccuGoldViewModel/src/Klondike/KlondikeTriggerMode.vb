' How a measurement is triggered, automatically or by hand.
Namespace Klondike
    Public Enum KlondikeTriggerMode
        Automatic
        Manual
    End Enum
End Namespace
