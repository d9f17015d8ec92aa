''' <summary>
''' used to figure out what sensor we are accessing.
''' </summary>
Public Enum Sensor
    ''' <summary>
    ''' There are no explicit values, so members number from 0 in this order, and inserting one
    ''' shifts every later value.
    ''' </summary>
    Digitizer
    Host
    Aux
    DoseDiode
    IonChamber
    Clamp
    kVStack
    LuminanceMeter
    IlluminanceMeter
End Enum

''' <summary>
''' Pages have explicit numbers 0 to 8, and retired pages keep theirs so the rest stay in place.
''' </summary>
Public Enum SensorCalibrationPage
    ''' <summary>
    ''' NoLongerUsedSensor
    ''' </summary>
    ''' <remarks></remarks>
    mA = 0
    kV = 1
    ''' <summary>
    ''' NoLongerUsedSensor
    ''' </summary>
    ''' <remarks></remarks>
    Aux = 2
    ''' <summary>
    ''' LegacySensor.Digitizer
    ''' </summary>
    ''' <remarks></remarks>
    DigitizerID = 3
    ''' <summary>
    ''' LegacySensor.DoseDiode
    ''' </summary>
    ''' <remarks></remarks>
    DoseDiode = 4
    ''' <summary>
    ''' LegacySensor.IonChamber
    ''' </summary>
    ''' <remarks></remarks>
    IonChamber = 5
    DigitizerCal = 6
    ''' <summary>
    ''' NoLongerUsedSensor
    ''' </summary>
    ''' <remarks></remarks>
    IonChamberTemp = 7
    Spare = 8
End Enum
