Namespace ViewModels.Device
  ''' <summary>
  ''' Undefined is value 0, so an unset field reads as Undefined rather than Offline. Error is
  ''' bracketed because it is a Visual Basic keyword.
  ''' </summary>
  Public Enum DeviceStatus
    ''' <summary>
    ''' Initial value, unitializated
    ''' </summary>
    Undefined

    ''' <summary>
    ''' Not connected, we wait for device
    ''' </summary>
    Offline

    ''' <summary>
    ''' We try connect to the selected device
    ''' </summary>
    Connecting

    ''' <summary>
    ''' Initialization of the device - into the background state
    ''' </summary>
    Init

    ''' <summary>
    ''' Initialization of the measurement - zerolevel
    ''' </summary>
    ZeroInit

    ''' <summary>
    ''' Zero level refine
    ''' </summary>
    ZeroRefine

    ''' <summary>
    ''' Zero level stabilize
    ''' </summary>
    ZeroStabilize

    ''' <summary>
    ''' Performed the measurement
    ''' </summary>
    Measurement

    ''' <summary>
    ''' Paused the measurement
    ''' </summary>
    Paused

    ''' <summary>
    ''' The device is in an error state
    ''' </summary>
    [Error]

  End Enum
End Namespace
