Namespace Types

    ''' <summary>
    ''' Item types every measurement may carry, whatever its device.
    ''' </summary>
    Public NotInheritable Class StandardItemTypes

        ''' <summary>
        ''' Each type here is in the Additional category except VirtualMeasurementFlag, which is a
        ''' Flag. ItemType equality compares only class and Id, so each Guid must differ from the
        ''' others for these types to stay apart as dictionary keys, for example inside a
        ''' MeasurementItemIdentifierTriple.
        ''' </summary>
        Public Shared ReadOnly MeasurementId As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A01"), StandardLabels.Manager.LabelResource("ItemTypeMeasurementId"), StandardItemTypeCategories.Additional)
        Public Shared ReadOnly MeasurementLink As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A02"), StandardLabels.Manager.LabelResource("ItemTypeMeasurementLink"), StandardItemTypeCategories.Additional)
        Public Shared ReadOnly MeasurementHierarchicalIndex As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A03"), StandardLabels.Manager.LabelResource("ItemTypeMeasurementHierarchicalIndex"), StandardItemTypeCategories.Additional)
        Public Shared ReadOnly StartTime As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A04"), StandardLabels.Manager.LabelResource("ItemTypeStartTime"), StandardItemTypeCategories.Additional)
        Public Shared ReadOnly TimePoint As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A05"), StandardLabels.Manager.LabelResource("ItemTypeTimePoint"), StandardItemTypeCategories.Additional)
        Public Shared ReadOnly VirtualMeasurementFlag As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A06"), StandardLabels.Manager.LabelResource("ItemTypeVirtualMeasurementFlag"), StandardItemTypeCategories.Flag)
        Public Shared ReadOnly VirtualMeasurementExtractionStartTime As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A07"), StandardLabels.Manager.LabelResource("ItemTypeVirtualMeasurementExtractionStartTime"), StandardItemTypeCategories.Additional)
        Public Shared ReadOnly VirtualMeasurementExtractionEndTime As New ItemType(New Guid("9B3E6A10-2C4D-4F5E-8A61-7C0D1E2F3A08"), StandardLabels.Manager.LabelResource("ItemTypeVirtualMeasurementExtractionEndTime"), StandardItemTypeCategories.Additional)

        ''' <summary>
        ''' No instances; the item types are reached through the shared fields.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' Puts the empty sensor type next to the other standard types.
    ''' </summary>
    Public NotInheritable Class StandardSensorTypes

        ''' <summary>
        ''' Holds the same instance that SensorType.Empty returns, so it is equal to that instance
        ''' under Is.
        ''' </summary>
        Public Shared ReadOnly EmptySensor As SensorType = SensorType.Empty()

        Private Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' Puts the empty device type next to the other standard types.
    ''' </summary>
    Public NotInheritable Class StandardDeviceTypes

        ''' <summary>
        ''' Holds the same instance that DeviceType.Empty returns, so it is equal to that instance
        ''' under Is.
        ''' </summary>
        Public Shared ReadOnly Empty As DeviceType = DeviceType.Empty()

        ''' <summary>
        ''' No instances; only the shared field is used.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class

End Namespace
