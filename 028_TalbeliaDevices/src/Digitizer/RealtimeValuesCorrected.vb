Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
    ''' <summary>
    ''' One real-time block in the units the measurement stores: the driver reports doses, rates and
    ''' currents in thousandths (mGy, mGy/s, mAs, mA), the kV in kilovolts and HVL and filtration in
    ''' millimetres (micrometres for a mammo calibration with a filter other than Al). Duration and
    ''' the DAPCheck+ values pass unchanged.
    ''' </summary>
    Public Class RealtimeValuesCorrected
        Implements IRealtimeValues

        Private Sub New()
        End Sub

        Public Property AgmsDose As Double Implements IRealtimeValues.AgmsDose
        Public Property AgmsRate As Double Implements IRealtimeValues.AgmsRate
        Public Property DAPCheckPlusDap As Double Implements IRealtimeValues.DAPCheckPlusDap
        Public Property DAPCheckPlusRate As Double Implements IRealtimeValues.DAPCheckPlusRate
        Public Property DoseDiodeDose As Double Implements IRealtimeValues.DoseDiodeDose
        Public Property DoseDiodeRate As Double Implements IRealtimeValues.DoseDiodeRate
        Public Property Duration As Double Implements IRealtimeValues.Duration
        Public Property Filtration As Double Implements IRealtimeValues.Filtration
        Public Property HVL As Double Implements IRealtimeValues.HVL
        Public Property IonChamberDose As Double Implements IRealtimeValues.IonChamberDose
        Public Property IonChamberRate As Double Implements IRealtimeValues.IonChamberRate
        Public Property KvAverage As Double Implements IRealtimeValues.KvAverage
        Public Property MaCurrent As Double Implements IRealtimeValues.MaCurrent
        Public Property MaCurrentRate As Double Implements IRealtimeValues.MaCurrentRate

        ''' <summary>
        ''' The rapid-mode flag, trigger start index and sample interval are taken as the caller
        ''' passes them; the unit conversion does not depend on them.
        ''' </summary>
        Public Shared Function FromRawValues(raw As RealtimeValuesRaw,
                                             isRapidModeActive As Boolean,
                                             triggerStartIndex As Integer,
                                             sampleInterval As Double,
                                             kvCalibration As IKVStackCalibration) As IRealtimeValues
            Return New RealtimeValuesCorrected() With {
                .Duration = raw.Duration,
                .DAPCheckPlusDap = raw.DAPCheckPlusDap,
                .DAPCheckPlusRate = raw.DAPCheckPlusRate,
                .DoseDiodeDose = raw.DoseDiodeDose / 1000.0,
                .DoseDiodeRate = raw.DoseDiodeRate / 1000.0,
                .IonChamberDose = raw.IonChamberDose / 1000.0,
                .IonChamberRate = raw.IonChamberRate / 1000.0,
                .MaCurrent = raw.MaCurrent / 1000.0,
                .MaCurrentRate = raw.MaCurrentRate / 1000.0,
                .KvAverage = raw.KvAverage * 1000,
                .Filtration = raw.Filtration / FiltrationDivisor(kvCalibration),
                .HVL = raw.HVL / 1000.0,
                .AgmsDose = raw.AgmsDose / 1000.0,
                .AgmsRate = raw.AgmsRate / 1000.0
            }
        End Function

        Private Shared Function FiltrationDivisor(kvCalibration As IKVStackCalibration) As Double
            If kvCalibration.Modality = Modality.Mammo AndAlso kvCalibration.FilterMaterial <> AnodeFilterMaterial.Al Then
                Return 1000000.0
            End If
            Return 1000.0
        End Function
    End Class
End Namespace
