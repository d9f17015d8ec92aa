Imports System.Runtime.InteropServices

Namespace Digitizer

    ''' <summary>
    ''' The sensor monitor the native digitizer driver fills during a measurement (marshaled in
    ''' field order): the pulse count and, per sensor, a range flag that is non-zero when the
    ''' sensor's signal left its range.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Class DigitizerSensorStates
        Public Pulses As Integer
        Public IonChamberRange As Integer
        Public DoseDiodeRange As Integer
        Public AgmsRange As Integer
        Public AgmsDoseRange As Integer
        Public AuxRange As Integer
        Public ClampRange As Integer

        Public Function IsIonChamberOutOfRange() As Boolean
            Return IonChamberRange <> 0
        End Function

        Public Function IsDoseDiodeOutOfRange() As Boolean
            Return DoseDiodeRange <> 0
        End Function

        Public Function IsAgmsOutOfRange() As Boolean
            Return AgmsRange <> 0
        End Function

        Public Function IsAgmsDoseOutOfRange() As Boolean
            Return AgmsDoseRange <> 0
        End Function

        Public Function IsAuxOutOfRange() As Boolean
            Return AuxRange <> 0
        End Function

        Public Function IsClampOutOfRange() As Boolean
            Return ClampRange <> 0
        End Function
    End Class

    ''' <summary>
    ''' Integrals of the dose window, filled by the native Accumulate call (marshaled in field
    ''' order).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Class AccumulationResults
        Public IonChamberIntegral As Double
        Public DoseDiodeIntegral As Double
        Public CurrentIntegral As Double
        Public AuxIntegral As Double
    End Class

    ''' <summary>
    ''' Rates and per-pulse doses of the dose window, filled by the native Dbuf call (marshaled in
    ''' field order).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Class DbufResults
        Public IonChamberRate As Double
        Public DoseDiodeRate As Double
        Public DosePulseRate As Double
        Public IonChamberDosePerPulse As Double
        Public DoseDiodeDosePerPulse As Double
    End Class

    ''' <summary>
    ''' The multi-sensor readings of a window, filled by the native kVcalc call (marshaled in
    ''' field order).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Class KVResults
        Public AveragekV As Double
        Public kVWidth As Double
        Public Dose As Double
        Public DoseRate As Double
        Public DosePerPulse As Double
        Public DosePermAs As Double
        Public HVL As Double
        Public Filtration As Double
    End Class

    ''' <summary>
    ''' The spectral kV readings of a window, filled by the native FFTkVp call (marshaled in field
    ''' order).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Class FFTkVResults
        Public AveragekV As Double
        Public FFTkVp As Double
        Public PPV As Double
        Public RMSkVNoise As Double
        Public ZeroToPeakRipple As Double
        Public FFTPeakRippleFrequency As Double
        Public PulseRepititionFrequency As Double
        Public TimeCompressionFactor As Double
    End Class

End Namespace
