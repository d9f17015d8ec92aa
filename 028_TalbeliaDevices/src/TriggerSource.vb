''' <summary>
''' The values are set explicitly to 0 through 3, and these numbers identify the trigger source.
''' </summary>
Public Enum TriggerSource
    ''' <summary>
    ''' The trigger source is Sensor multisensor
    ''' </summary>
    ''' <remarks></remarks>
    MultiSensor = 0
    ''' <summary>
    ''' The trigger sensor is the Ion chamber page
    ''' </summary>
    ''' <remarks></remarks>
    IonChamber = 1
    ''' <summary>
    ''' The trigger source is the dose diode page
    ''' </summary>
    ''' <remarks></remarks>
    DoseDiode = 2
    ''' <summary>
    ''' The trigger source is the AUX page
    ''' </summary>
    ''' <remarks></remarks>
    Aux = 3
End Enum
