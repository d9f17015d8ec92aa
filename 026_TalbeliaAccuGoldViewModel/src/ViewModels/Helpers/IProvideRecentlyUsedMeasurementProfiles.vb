' Supplies recently used measurement profiles as profile file items.
Namespace ViewModels.Helpers
  Public Interface IProvideRecentlyUsedMeasurementProfiles
    Function GetRecentProfiles() As IEnumerable(Of ProfileFileItem)
  End Interface

End Namespace
