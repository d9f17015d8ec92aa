''' <summary>
''' Read-only view over a calibration that returns MaxmmAl and MinmmAl divided by 1000 when the
''' modality is Mammo and the filter material is not Al, and returns them unchanged otherwise. For
''' example, 30 becomes 0.03. Values are read from the wrapped calibration on every access, so later
''' changes to it show through.
''' </summary>
Public Class KVStackCalibrationFiltrations
    Public Sub New(ByVal baseCalibration As IKVStackCalibration)
        _baseCalibration = baseCalibration
    End Sub
    Private _baseCalibration As IKVStackCalibration

    Public ReadOnly Property MaxmmAl As Double
        Get
            Return ScaleIfNecessary(_baseCalibration.MaxmmAl)
        End Get
    End Property

    Private Function ScaleIfNecessary(ByVal value As Double) As Double
        If NeedsToBeScaledToMicroMeters() Then
            Return value / 1000
        Else
            Return value
        End If
    End Function

    Private Function NeedsToBeScaledToMicroMeters() As Boolean
        Return _baseCalibration.Modality = Modality.Mammo AndAlso _baseCalibration.FilterMaterial <> AnodeFilterMaterial.Al
    End Function

    Public ReadOnly Property MinmmAl As Double
        Get
            Return ScaleIfNecessary(_baseCalibration.MinmmAl)
        End Get
    End Property
End Class
