Namespace Digitizer.MultiSensorCalibration

    ''' <summary>
    ''' The correction that changes nothing: every quadratic and additive factor 0, every linear
    ''' factor 1, and the empty Guid. A calibration used without a correction carries it.
    ''' </summary>
    Public Class IdentityMultisensorCorrection
        Inherits MultisensorCorrectionVersion2

        Private Sub New()
        End Sub

        Public Shared Function CreateIdentity() As IdentityMultisensorCorrection
            Return New IdentityMultisensorCorrection() With {.Name = String.Empty, .GroupName = String.Empty, .Guid = Guid.Empty}
        End Function

    End Class

End Namespace
