''' <summary>
''' Represents the state of a <see cref="Obdedex.MeasurementFramework.Measurement"/>
''' or <see cref="Obdedex.MeasurementFramework.Measurement.MeasurementItem"/>; hidden in the digitizer's interface.
''' </summary>
Public Enum MeasurementState
    ''' <summary>
    ''' The default state. Not yet initialized.
    ''' </summary>
    ''' <remarks></remarks>
    None
    ''' <summary>
    ''' When the measurement/item is created.
    ''' </summary>
    ''' <remarks></remarks>
    [New]
    ''' <summary>
    ''' When we fill the values (signals/concrete implementation)
    ''' </summary>
    ''' <remarks></remarks>
    Updated
    ''' <summary>
    ''' when all the builders have contributed values to the items.
    ''' </summary>
    ''' <remarks></remarks>
    Finished
    ''' <summary>
    ''' we failed.
    ''' </summary>
    ''' <remarks></remarks>
    Faulted
End Enum
