Namespace Types

    ''' <summary>
    ''' The label resources of the framework's own types (resource Obdedex.MeasurementFramework.Types.Labels).
    ''' </summary>
    Friend NotInheritable Class StandardLabels

        Friend Shared ReadOnly Manager As New LabelResourceManager(GetType(StandardLabels))

        Private Sub New()
        End Sub

    End Class

End Namespace
