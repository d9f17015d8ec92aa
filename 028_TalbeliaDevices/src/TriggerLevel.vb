''' <summary>
''' The thresholds do not rise with the value: Standard is 51 µV, High is 204 µV and Low is 1.275
''' mV. FreeRun needs at least 480 samples.
''' </summary>
Public Enum TriggerLevel

    ''' <summary>
    ''' The digitizer will start its runs each time and automatically as soon as get
    ''' measurement on a selected trigger source with at least 480 samples.
    ''' </summary>
    ''' <remarks></remarks>
    FreeRun = 0
    ''' <summary>
    ''' The digitizer will start its runs each time get
    ''' measurement on a selected trigger source ≥ 1.275mV.
    ''' </summary>
    ''' <remarks></remarks>
    Low = 1
    ''' <summary>
    ''' The digitizer will start its runs each time and automatically get
    ''' measurement on a selected trigger source ≥ 51μV.
    ''' </summary>
    ''' <remarks></remarks>
    Standard = 2
    ''' <summary>
    ''' The digitizer will start its runs each time and automatically get
    ''' measurement on a selected trigger source ≥ 204μV.
    ''' </summary>
    ''' <remarks></remarks>
    High = 3
End Enum
