''' <summary>
''' Builds one shared correction object whose dose, kV and HVL factors are 0 additive, 1 linear and
''' 0 quadratic, with an empty name and a fixed Guid. It is created on the first call and cached in
''' _instance, so every later call returns that same object.
''' </summary>
Public Class EmptyMultiSensorCorrection
    Inherits MultiSensorCorrection

    Public Shared Function CreateEmpty() As EmptyMultiSensorCorrection
        If _instance Is Nothing Then
            _instance = New EmptyMultiSensorCorrection()
            With _instance
                .Name = ""
                .DoseAdditiveFactor = 0.0
                .DoseLinearFactor = 1.0
                .DoseQuadraticFactor = 0.0
                .kVAdditiveFactor = 0.0
                .kVLinearFactor = 1.0
                .kVQuadraticFactor = 0.0
                .HVLAdditiveFactor = 0.0
                .HVLLinearFactor = 1.0
                .HVLQuadraticFactor = 0.0
                .Guid = New Guid("CAE0062E-FDC7-430C-82BE-DC3E384A8A22")
            End With
        End If
        Return _instance
    End Function

    Private Shared _instance As EmptyMultiSensorCorrection
End Class
