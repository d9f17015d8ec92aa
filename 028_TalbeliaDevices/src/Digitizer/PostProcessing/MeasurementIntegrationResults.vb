' Immutable bundle of one measurement's duration, the integration results for the ion chamber,
' dose diode, current and auxiliary inputs, and the pulse results, all set once by the
' constructor.
Namespace Digitizer.PostProcessing
  Friend Structure MeasurementIntegrationResults

    Friend Sub New(duration As Double, ionChamberResults As SensorIntegrationResults, doseDiodeResults As SensorIntegrationResults, currentResults As SensorIntegrationResults, auxResults As SensorIntegrationResults, pulseResults As PulseResults)
      Me.Duration = duration
      Me.IonChamberResults = ionChamberResults
      Me.DoseDiodeResults = doseDiodeResults
      Me.CurrentResults = currentResults
      Me.AuxResults = auxResults
      Me.PulseResults = pulseResults
    End Sub

    ''' <summary>
    ''' The fields are ReadOnly, so changing a value needs a new instance.
    ''' </summary>
    Friend ReadOnly Duration As Double
    Friend ReadOnly IonChamberResults As SensorIntegrationResults
    Friend ReadOnly DoseDiodeResults As SensorIntegrationResults
    Friend ReadOnly CurrentResults As SensorIntegrationResults
    Friend ReadOnly AuxResults As SensorIntegrationResults
    Friend ReadOnly PulseResults As PulseResults

  End Structure
End Namespace
