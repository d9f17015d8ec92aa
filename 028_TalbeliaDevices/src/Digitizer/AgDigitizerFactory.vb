Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
    ''' <summary>
    ''' Builds digitizers from the standard raw configuration, which it casts and wraps in a new
    ''' AgDigitizer.
    ''' </summary>
    Public Class AgDigitizerFactory
        Implements IDigitizerFactory

        ''' <summary>
        ''' Each call asks CreateStandard again and returns a new AgDigitizer; this class caches
        ''' nothing.
        ''' </summary>
        Public Function CreateDigitizer() As IDigitizer Implements IDigitizerFactory.CreateDigitizer
            ' DirectCast throws InvalidCastException if the standard configuration is not a
            ' DigitizerRawConfiguration.
            Dim rawConfiguration As DigitizerRawConfiguration = DirectCast(DigitizerRawConfigurationFactory.CreateStandard(), DigitizerRawConfiguration)

            ' The cast configuration is passed to the AgDigitizer constructor as is.
            Return New AgDigitizer(rawConfiguration)
        End Function
    End Class


End Namespace
