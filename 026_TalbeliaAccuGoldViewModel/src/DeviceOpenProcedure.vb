''' <summary>
''' Ways a device connection can be opened, from USB to network.
''' </summary>
Public Enum DeviceOpenProcedure
    Undefined
    USB
    NuggetAp
    IP
    Enumerate
    Service
End Enum
