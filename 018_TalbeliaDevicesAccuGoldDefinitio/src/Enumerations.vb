Option Strict On
Option Explicit On
Option Infer Off

Public Enum TriggerSource
    ''' <summary>
    ''' Undefined is -1, so the first real source, MultiSensor, keeps the value 0.
    ''' </summary>
    Undefined = -1
    MultiSensor
    IonChamber
    DAPChamber
    DoseDiode
    LightSensor
    DAPCheckPlusSensor
    mA
End Enum

Public Enum TriggerThreshold
    BlockAverage
    FloatingAverage
End Enum

Public Enum TriggerLevel
    ''' <summary>
    ''' Undefined is -1, so FreeRun is 0 and the levels count up from there.
    ''' </summary>
    Undefined = -1
    FreeRun
    Low
    Standard
    High
End Enum

Public Enum Modality
    General
    Mammo
    CT
End Enum

''' <summary>
''' Values follow declaration order from 0. Reordering changes the numeric value of every later
''' member.
''' </summary>
Public Enum Sensor
    Digitizer
    DoseDiode
    IonChamber
    DAPChamber
    DLPChamber
    Clamp
    kVStack
    LuminanceMeter
    IlluminanceMeter
    DAPCheckPlus
End Enum

Public Enum SensorGeneration
    Agms
    AgmsDm
End Enum
