Imports System.Threading.Tasks

''' <summary>
''' The (info, context) constructor lets this Serializable exception be rebuilt when it is
''' deserialized.
''' </summary>
<Serializable>
Public Class NativeCallToKvCalcFailedException
    Inherits BaseException
    Public Sub New()
    End Sub

    Public Sub New(message As System.String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As System.String, innerException As System.Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

''' <summary>
''' Corrects measurement values
''' </summary>
Public Class MultiSensorCorrector

    ''' <summary>
    ''' The constructor does not check for Nothing, and every correction method dereferences this
    ''' field.
    ''' </summary>
    Private ReadOnly _correction As MultiSensorCorrection

    Public Sub New(correction As MultiSensorCorrection)
        _correction = correction
    End Sub

#Region "KV"

    ''' <summary>
    ''' Corrects a given voltage 
    ''' </summary>
    ''' <param name="volt">The voltage in volt</param>
    ''' <returns>The corrected voltage in volt</returns>
    ''' <remarks></remarks>
    Public Function CorrectVoltage(volt As Double) As Double
        Const K_V_TO_KV As Double = 1000
        Const KV_TO_V As Double = 1000
        ' The polynomial is defined in kilovolts. For example, 80000 V is 80 kV; with factors 0,
        ' 1.02 and -0.5 that gives 81.1 kV, returned as 81100 V.
        Dim kilovolt = volt / K_V_TO_KV
        Return (_correction.kVQuadraticFactor * Math.Pow(kilovolt, 2) +
                _correction.kVLinearFactor * kilovolt + _correction.kVAdditiveFactor) * KV_TO_V
    End Function

#End Region

#Region "Dose"

    ''' <summary>
    ''' Corrects a given Dose
    ''' </summary>
    ''' <param name="doseGray">The dose in gray</param>
    ''' <returns>The corrected dose in gray</returns>
    ''' <remarks></remarks>
    Public Function CorrectDose(doseGray As Double) As Double
        ' The dose polynomial is applied directly in gray, with no unit scaling.
        Return _correction.DoseQuadraticFactor * Math.Pow(doseGray, 2) +
                _correction.DoseLinearFactor * doseGray + _correction.DoseAdditiveFactor
    End Function

#End Region

#Region "HVL"

    ''' <summary>
    ''' Corrects a given hvl
    ''' </summary>
    ''' <param name="hvlMeters">The value in meters</param>
    ''' <returns>The corrected hvl in meters</returns>
    ''' <remarks></remarks>
    Public Function CorrectHVL(hvlMeters As Double) As Double
        Const M_TO_MM As Double = 1000
        Const MM_TO_M As Double = 1000
        ' The HVL polynomial is defined in millimetres. For example, 0.0025 m is 2.5 mm; with
        ' factors 0, 1.1 and 0 that gives 2.75 mm, returned as 0.00275 m.
        Dim hvlMm = hvlMeters * M_TO_MM
        Return (_correction.HVLQuadraticFactor * Math.Pow(hvlMm, 2) +
                _correction.HVLLinearFactor * hvlMm + _correction.HVLAdditiveFactor) / MM_TO_M
    End Function

#End Region


#Region " DoseWave"

    ''' <summary>
    ''' Checks if dose correction wave is needed
    ''' </summary>
    ''' <returns>True if correction is needed</returns>
    ''' <remarks></remarks>
    Public Function IsDoseWaveCorrectionNeeded() As Boolean
        ' Exact comparison with the identity coefficients means any difference, however small,
        ' turns correction on.
        If _correction.DoseQuadraticFactor = 0.0 AndAlso
                _correction.DoseLinearFactor = 1.0 AndAlso
                _correction.DoseAdditiveFactor = 0.0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Corrects a given dose wave
    ''' </summary>
    ''' <param name="doseWave">The dose wave in gray</param>
    ''' <returns>The corrected dose wave in gray</returns>
    ''' <remarks></remarks>
    Public Function CorrectDoseWave(doseWave As Single()) As Single()
        If IsDoseWaveCorrectionNeeded() Then
            ' The array is changed in place and the same reference is returned. Each index is
            ' written by one iteration only. The Double result is narrowed to Single.
            Parallel.For(0, doseWave.Length, Sub(index As Int64) doseWave(index) = CorrectDose(doseWave(index)))
        End If
        Return doseWave
    End Function

#End Region

#Region " kVWave"

    ''' <summary>
    ''' Checks if kV correction wave is needed
    ''' </summary>
    ''' <returns>True if correction is needed</returns>
    ''' <remarks></remarks>
    Public Function IsKVWaveCorrectionNeeded() As Boolean
        If _correction.kVQuadraticFactor = 0.0 AndAlso
                _correction.kVLinearFactor = 1.0 AndAlso
                _correction.kVAdditiveFactor = 0.0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Corrects a given kV wave
    ''' </summary>
    ''' <param name="kvWave">The kv wave in volt</param>
    ''' <returns>The corrected kv wave in volt</returns>
    ''' <remarks>If negative kV samples are found they are not corrected.</remarks>
    Public Function CorrectKVWave(kvWave As Single()) As Single()
        If IsKVWaveCorrectionNeeded() Then
            Parallel.For(0, kvWave.Length,
                         Sub(index As Int64)
                             ' Samples at or below zero keep their raw value; only positive
                             ' samples go through the polynomial.
                             If kvWave(index) > 0.0 Then
                                 kvWave(index) = CorrectVoltage(kvWave(index))
                             End If
                         End Sub)
        End If
        Return kvWave
    End Function

#End Region

End Class
