Namespace Resources

    ''' <summary>
    ''' Marks a resource property with the label it is generated from: its key, culture, order,
    ''' comment and the preference group it belongs to.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public NotInheritable Class GenerateResxLabel_PR
        Inherits Attribute

        Public Sub New(key As String, culture As String, order As Integer, comment As String, group As Preferences.PreferenceGroups)
            Me.Key = key
            Me.Culture = culture
            Me.Order = order
            Me.Comment = comment
            Me.Group = group
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Culture As String
        Public ReadOnly Property Order As Integer
        Public ReadOnly Property Comment As String
        Public ReadOnly Property Group As Preferences.PreferenceGroups
    End Class

End Namespace
