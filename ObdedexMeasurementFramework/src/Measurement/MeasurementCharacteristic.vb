Namespace Measurement
    ''' <summary>
    ''' The kind of exposure a measurement shows, which picks the automatic profile. Normal,
    ''' Fluoro and Mammography are other names of the three modes. Nothing, None and Average ask
    ''' for no particular mode: the profile mapper treats them as the normal mode.
    ''' </summary>
    Public Enum MeasurementCharacteristic
        NonFluoroNonMammo = 0
        Normal = NonFluoroNonMammo
        FluoroNonMammo = 1
        Fluoro = FluoroNonMammo
        Mammo = 2
        Mammography = Mammo
        [Nothing] = 3
        None = [Nothing]
        Average = 4
    End Enum
End Namespace
