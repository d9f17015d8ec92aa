''' <summary>
''' Agms (0) is the second generation and AgmsDm (1) the first.
''' </summary>
Public Enum SensorGeneration

    ''' <summary>
    ''' Sensor kV Calibration Second Generation (Double is the Sensor's calibration).
    ''' </summary>
    Agms
    ''' <summary>
    ''' Sensor kV Calibration First Generation (Table is the Sensor's calibration).
    ''' </summary>
    AgmsDm
End Enum
