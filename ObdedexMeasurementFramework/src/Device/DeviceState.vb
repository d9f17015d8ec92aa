Namespace Device
    ''' <summary>
    ''' State of a measuring device. Callers name each state in up to three spellings (the device
    ''' status words, the connection words of the device bar, and the device layer's words); the
    ''' device bar's own mapping to the status words tells which are the same state.
    ''' </summary>
    Public Enum DeviceState
        Undefined = 0
        Closed = Undefined
        Created = Undefined
        Offline = 1
        Closing = Offline
        NotConnected = Offline
        Connecting = 2
        Opening = Connecting
        Initializing = 3
        OpenInit = Initializing
        Prepared = Initializing
        ZeroInit = 4
        OpenStandby = ZeroInit
        ZeroRefine = 5
        OpenStayActive = ZeroRefine
        ZeroStabilize = 6
        Open = ZeroStabilize
        Measurement = 7
        OpenMeasure = Measurement
        Paused = 8
        OpenMeasurePaused = Paused
        ErrorState = 9
        [Error] = ErrorState
        ErrorWhileConnected = ErrorState
    End Enum
End Namespace
