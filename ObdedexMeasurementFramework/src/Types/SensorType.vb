Namespace Types

    ''' <summary>
    ''' Equality and hash come from AbstractType: same class and same Id.
    ''' </summary>
    Public Class SensorType
        Inherits AbstractType

        ''' <summary>
        ''' Built once per process; Empty returns this one instance, which
        ''' StandardSensorTypes.EmptySensor also holds.
        ''' </summary>
        Private Shared ReadOnly _empty As New SensorType(Guid.Empty, StandardLabels.Manager.LabelResource("SensorTypeEmpty"))

        Public Sub New(id As Guid, labelResource As LabelResource)
            MyBase.New(id, labelResource)
        End Sub

        Public Shared Function Empty() As SensorType
            Return _empty
        End Function

    End Class

End Namespace
