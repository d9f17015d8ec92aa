Namespace Types

    ''' <summary>
    ''' Equality and hash come from AbstractType, so two device types match when both are DeviceType
    ''' and share an Id.
    ''' </summary>
    Public Class DeviceType
        Inherits AbstractType

        ''' <summary>
        ''' Built once per process; Empty returns this same instance on every call.
        ''' </summary>
        Private Shared ReadOnly _empty As New DeviceType(Guid.Empty, StandardLabels.Manager.LabelResource("DeviceTypeEmpty"))

        Public Sub New(id As Guid, labelResource As LabelResource)
            MyBase.New(id, labelResource)
        End Sub

        Public Shared Function Empty() As DeviceType
            Return _empty
        End Function

    End Class

End Namespace
