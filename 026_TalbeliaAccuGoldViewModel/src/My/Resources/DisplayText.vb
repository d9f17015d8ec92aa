' Exposes the ExportDataToCsvFile display string, read by that key from the module's
' ResourceManager for resourceCulture, and tags it with the ExportData preference group.
Imports Obdedex.Globalization.Preferences
Imports Obdedex.Globalization.Resources

Namespace My.Resources
  Partial Module DisplayText
    <GenerateResxLabel_PR("ExportDataToCsvFile", "en", 0, "", PreferenceGroups.ExportData)> _
    Public ReadOnly Property ExportDataToCsvFile() As String
      Get
        Return ResourceManager.GetString("ExportDataToCsvFile", resourceCulture)
      End Get
    End Property
  End Module
End Namespace
