' Exposes current realtime readings as read-only Double properties: dose and rate pairs for
' several sensors, plus duration, filtration, HVL, average kV and mA figures. Consumers can only
' read them, and each implementer decides how every value is produced.
Namespace Digitizer
    ''' <summary>
    ''' This Interface is used in the MultiSnapshot by every Sensor
    ''' </summary>
    Public Interface IRealtimeValues
        ReadOnly Property AgmsDose As Double
        ReadOnly Property AgmsRate As Double
        ReadOnly Property DAPCheckPlusDap As Double
        ReadOnly Property DAPCheckPlusRate As Double
        ReadOnly Property DoseDiodeDose As Double
        ReadOnly Property DoseDiodeRate As Double
        ReadOnly Property Duration As Double
        ReadOnly Property Filtration As Double
        ReadOnly Property HVL As Double
        ReadOnly Property IonChamberDose As Double
        ReadOnly Property IonChamberRate As Double
        ReadOnly Property KvAverage As Double
        ReadOnly Property MaCurrent As Double
        ReadOnly Property MaCurrentRate As Double
    End Interface
End Namespace
