' Wraps an IKVStackCalibration and exposes its MinmmAl and MaxmmAl. Both values are divided by
' 1000 when the calibration is Mammo with a non-Rh filter, and passed through otherwise.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.MultiSensorCalibration
Public Class KVStackCalibrationFiltrations
    Private ReadOnly _baseCalibration As IKVStackCalibration
    Public Sub New(baseCalibration As IKVStackCalibration)
        _baseCalibration = baseCalibration
    End Sub

    Public ReadOnly Property MaxmmAl As Double
        Get
            Return ScaleIfNecessary(_baseCalibration.MaxmmAl)
        End Get
    End Property

    Private Function ScaleIfNecessary(value As Double) As Double
        If NeedsToBeScaledToMicroMeters() Then
            ' For example, a Mammo calibration with a non-Rh filter and MaxmmAl 500 yields 0.5.
            ' The wrapped value is read on every access and never cached.
            Return value / 1000.0
        Else
            Return value
        End If
    End Function

    Private Function NeedsToBeScaledToMicroMeters() As Boolean
        Return _baseCalibration.Modality = Modality.Mammo AndAlso Not _baseCalibration.FilterMaterial = AnodeFilterMaterial.Rh
    End Function

    Public ReadOnly Property MinmmAl As Double
        Get
            Return ScaleIfNecessary(_baseCalibration.MinmmAl)
        End Get
    End Property
End Class
End Namespace
