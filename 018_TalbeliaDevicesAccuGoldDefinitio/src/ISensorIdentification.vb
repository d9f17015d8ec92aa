' Contract holding the digitizer's identity and one record per attachable sensor, extended or
' simple, plus a check of whether the digitizer and sensors form an allowed combination.
Option Strict On
Option Explicit On
Option Infer Off

Public Interface ISensorIdentification
    Property DigitizerInfo As NativeDigitizer
    Property DoseDiode As ExtendedNativeSensor
    Property IonChamber As ExtendedNativeSensor
    Property DAPChamber As ExtendedNativeSensor

    Property KV As SimpleNativeSensor
    Property LightSensor As SimpleNativeSensor
    Property DAPCheckPlusSensor As SimpleNativeSensor
    Property Clamp As SimpleNativeSensor

    Function IsDigitizerSensorCombinationAllowed() As Boolean

End Interface
