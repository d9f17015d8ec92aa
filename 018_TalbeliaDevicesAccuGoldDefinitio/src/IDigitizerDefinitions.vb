Public Enum ConnectionState

    Undefined = 0
    NotConnected = 1
    Connecting = 2
    Connected = 3
    Disconnecting = 4

End Enum

''' <summary>
''' Values are implicit, 0 for kVD1 through 8 for mA, so reordering members changes their
''' numbers.
''' </summary>
Public Enum DigitizerInput
    kVD1
    kVD2
    kVD3
    kVD4
    Aux
    Diode
    Chamber
    Spare
    mA
    ' Other names callers use for the same inputs.
    Power = kVD1
    LuminoCoverage = kVD2
    Hrd = kVD3
    MultiSensor = kVD1
    Channel4 = kVD1
    IonChamber = Chamber
    DAPChamber = Chamber
    Trig = Chamber
    Channel2 = Chamber
    DoseDiode = Diode
    Channel5 = Diode
    DAPCheckPlus = Aux
    DapCheckPlusSensor = Aux
    Light = Aux
    Clamp = mA
    Irradiation = Spare
End Enum

''' <summary>
''' Error is bracketed because it is a keyword. Zeroing runs through three states between
''' Command and RadiationMeasurement.
''' </summary>
Public Enum DigitizerState
    Undefined = 0
    Init = 1
    Wait = 2
    Command = 3
    ZeroInit = 4
    ZeroRefine = 5
    ZeroStabilize = 6
    RadiationMeasurement = 7
    [Error] = 8
    ' Other names callers use for the measuring state.
    Measurement_VariableExposure = 7
    Measurement_StableExposure = 7

End Enum

''' <summary>
''' The chamber handles in the same way for all modalities
''' </summary>
''' <remarks></remarks>
Public Interface IChamberSettings
    ''' <summary>
    ''' Negative values are invalid (negative sign will be automatically added for dose pulses in calibrations)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AveragesInPeaks As Integer
    ''' <summary>
    ''' Negative values are invalid (if a negative value is provided, it will be multiplied with -1)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property RiseTimeMicroseconds As Integer
    ''' <summary>
    ''' Not settable through this interface. Only AveragesInPeaks and RiseTimeMicroseconds can
    ''' be set directly.
    ''' </summary>
    ReadOnly Property IsWaveModeEnabled As Boolean

    Sub MergeFrom(chamberSettings As IChamberSettings)

End Interface
