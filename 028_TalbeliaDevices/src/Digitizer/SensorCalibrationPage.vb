' Lists the named sensor calibration pages as enum values, in declared order.
Namespace Digitizer
    Public Enum SensorCalibrationPage
        mA
        kV
        Aux
        DigitizerID
        DoseDiode
        IonChamber
        DigitizerCal
        IonChamberTemp
        Spare
    End Enum
End Namespace
