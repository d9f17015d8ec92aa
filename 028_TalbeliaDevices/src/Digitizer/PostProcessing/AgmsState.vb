' Defines two subclasses that each change only one constant of their base class: a dose wave
' renderer whose scale factor is 1, and a legacy-digitizer post processor whose dose correction
' factor is 1000.
Imports Talbelia.Devices.IonChamber
Imports Talbelia.MeasurementFramework
Imports Obdedex.MeasurementFramework
Imports System.IO.Abstractions

Namespace Digitizer.PostProcessing

    Friend Class AgmsDoseWaveRenderer
        Inherits DoseSensorWaveRenderer
        Protected Overrides ReadOnly Property ScaleFactor As Double
            Get
                Return 1
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Inherits all of its behaviour from the Plus digitizer post processor and overrides only the
    ''' dose correction constant.
    ''' </summary>
    Friend Class AgmsPostProcessorLegacyDigitizer
        Inherits AgmsPostProcessorPlusDigitizer
        Protected Overrides ReadOnly Property DoseCorrectionFactor As Double
            Get
                Return 1000
            End Get
        End Property
    End Class
End Namespace
