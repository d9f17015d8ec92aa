Namespace Preferences

    ''' <summary>
    ''' The groups of user preferences a generated label belongs to.
    ''' </summary>
    Public Enum PreferenceGroups
        ExportData
    End Enum

End Namespace
