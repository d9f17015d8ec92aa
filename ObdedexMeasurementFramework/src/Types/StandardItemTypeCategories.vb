Namespace Types

    ''' <summary>
    ''' The standard categories; each is one instance for the life of the process.
    ''' </summary>
    Public NotInheritable Class StandardItemTypeCategories

        ''' <summary>
        ''' Each category is built once, when the class is first used, and takes its label from
        ''' StandardLabels.Manager by key. Equality comes from AbstractType and compares only class
        ''' and Id, so the distinct Ids are what keep these categories from comparing equal to each
        ''' other and to Uncategorized.
        ''' </summary>
        Public Shared ReadOnly Main As New ItemTypeCategory(New Guid("4F0D2C61-7B0E-4E47-9C43-2D6E0A1B5C01"), StandardLabels.Manager.LabelResource("ItemTypeCategoryMain"))
        Public Shared ReadOnly Additional As New ItemTypeCategory(New Guid("4F0D2C61-7B0E-4E47-9C43-2D6E0A1B5C02"), StandardLabels.Manager.LabelResource("ItemTypeCategoryAdditional"))
        Public Shared ReadOnly Flag As New ItemTypeCategory(New Guid("4F0D2C61-7B0E-4E47-9C43-2D6E0A1B5C03"), StandardLabels.Manager.LabelResource("ItemTypeCategoryFlag"))
        Public Shared ReadOnly SensorInfo As New ItemTypeCategory(New Guid("4F0D2C61-7B0E-4E47-9C43-2D6E0A1B5C04"), StandardLabels.Manager.LabelResource("ItemTypeCategorySensorInfo"))
        Public Shared ReadOnly Wave As New ItemTypeCategory(New Guid("4F0D2C61-7B0E-4E47-9C43-2D6E0A1B5C05"), StandardLabels.Manager.LabelResource("ItemTypeCategoryWave"))
        Public Shared ReadOnly Hardware As New ItemTypeCategory(New Guid("4F0D2C61-7B0E-4E47-9C43-2D6E0A1B5C06"), StandardLabels.Manager.LabelResource("ItemTypeCategoryHardware"))

        ''' <summary>
        ''' The category of item types made without one.
        ''' </summary>
        Friend Shared ReadOnly Uncategorized As New ItemTypeCategory(Guid.Empty, StandardLabels.Manager.LabelResource("ItemTypeCategoryUncategorized"))

        ''' <summary>
        ''' The private constructor prevents instances; callers use only the shared fields.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class

End Namespace
