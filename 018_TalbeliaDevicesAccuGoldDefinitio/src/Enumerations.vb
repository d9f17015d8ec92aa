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
    ' Other names callers use for the same sources.
    Sensor = MultiSensor
    KVStack = MultiSensor
    Obdedex = IonChamber
    ExternalTrigger = DAPChamber
    DoseDiod = DoseDiode
    LineVoltageTrigger = DoseDiode
    Light = LightSensor
    LightmeterChannel1 = LightSensor
    Aux = LightSensor
    DAPCheckPlus = DAPCheckPlusSensor
    ClampMeter = mA
End Enum

Public Enum TriggerThreshold
    BlockAverage
    FloatingAverage
    ' Other names callers use: an absolute threshold is compared with the block average, a
    ' relative one with the floating average.
    Absolute = BlockAverage
    Relative = FloatingAverage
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
    ' Other names callers use for the same levels.
    Free = FreeRun
    Cumulative = FreeRun
    AllZero = FreeRun
    Sensor = Low
    MMode = Standard
    Auto = Standard
    Fast = High
End Enum

Public Enum Modality
    General
    Mammo
    CT
    ' Other names callers use for the same modalities.
    Diagnostic = General
    XRay = General
    Mammography = Mammo
    Tomo = CT
    ' Further modalities callers name, after the first three so their values stay.
    None
    FlatPanel
    Biplanar
    AGQA
    ' The combined modality callers name (flashlight with fluoroscopy), after the others.
    FlashlightAndFluoroscopy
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
    ' Inputs callers name that have no sensor above; appended so earlier values stay.
    Aux
    ' Other names callers use for the sensors above.
    KV = kVStack
    kVcalc = kVStack
    Multi = kVStack
    Multisensor = kVStack
    Ich = IonChamber
    IonizationChamber = IonChamber
    External = DAPChamber
    Light = LuminanceMeter
    LightSensor = LuminanceMeter
    Lightmeter = LuminanceMeter
    PhotoDiode = LuminanceMeter
    Illuminance = IlluminanceMeter
    Lightmeter2 = IlluminanceMeter
    SpectralResponseDiode = IlluminanceMeter
    mA = Clamp
    ClampMeter = Clamp
    EIN_Clamp = Clamp
End Enum

Public Enum SensorGeneration
    Agms
    AgmsDm
    ' The multisensor that carries its calibration data, as callers name it.
    MultiSensorWithCalData = AgmsDm
    ' The first generation (calibrations identified by their Guid), as callers name it.
    Version1 = Agms
End Enum
