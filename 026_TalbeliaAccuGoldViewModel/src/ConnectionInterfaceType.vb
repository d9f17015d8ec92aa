''' <summary>
''' Kinds of connection a measurement source can use, including replay and reanalysis, with
''' Undefined as the zero default.
''' </summary>
Public Enum ConnectionInterfaceType
    Undefined
    USB
    USBSerial
    WifiAccessPoint
    API
    Replay
    Reanalyze
End Enum
