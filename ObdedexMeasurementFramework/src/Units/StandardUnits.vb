Namespace Units

    ''' <summary>
    ''' The base units; each is one instance for the life of the process.
    ''' </summary>
    Public NotInheritable Class StandardUnits

        Public Shared ReadOnly Empty As New AtomUnit("", "")
        Public Shared ReadOnly Second As New AtomUnit("Second", "s")
        Public Shared ReadOnly Meter As New AtomUnit("Meter", "m")
        Public Shared ReadOnly Ampere As New AtomUnit("Ampere", "A")
        Public Shared ReadOnly Volt As New AtomUnit("Volt", "V")
        Public Shared ReadOnly Gray As New AtomUnit("Gray", "Gy")
        Public Shared ReadOnly Hertz As New AtomUnit("Hertz", "Hz")
        Public Shared ReadOnly Lux As New AtomUnit("Lux", "lx")
        Public Shared ReadOnly Candela As New AtomUnit("Candela", "cd")
        Public Shared ReadOnly Celsius As New AtomUnit("Degree Celsius", "°C")
        Public Shared ReadOnly GrayPerSecond As AtomUnit = New Unit(Gray.ToUnitWithExponent(), Second.ToUnitWithExponent(-1))

        Private Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' The display conversions the user may choose: dose in röntgen or sievert, time base in
    ''' minutes or hours.
    ''' </summary>
    Public NotInheritable Class StandardConversionUnits

        ''' <summary>
        ''' 1 R of exposure gives 8.76 mGy air kerma, so 1 Gy shows as 114.2 R.
        ''' </summary>
        Public Shared ReadOnly Röntgen As New ConversionUnit("Röntgen", "R", 1 / 0.00876, 0.0, New SIMetricPrefix(0), StandardUnits.Gray)
        Public Shared ReadOnly Sievert As New ConversionUnit("Sievert", "Sv", 1.0, 0.0, New SIMetricPrefix(0), StandardUnits.Gray)
        Public Shared ReadOnly SecondToMinute As New ConversionUnit("Minute", "min", 1.0, 0.0, New SIMetricPrefix("min", "Minute", 60), StandardUnits.Second)
        Public Shared ReadOnly SecondToHour As New ConversionUnit("Hour", "h", 1.0, 0.0, New SIMetricPrefix("h", "Hour", 3600), StandardUnits.Second)

        Private Sub New()
        End Sub

    End Class

End Namespace
