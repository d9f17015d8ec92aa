Namespace ViewModels.Device
  ''' <summary>
  ''' CanChangeSettings is value 0, so an unset field allows changing settings.
  ''' </summary>
  Public Enum SettingsMenuState

    ''' <summary>
    ''' The user can change the settings
    ''' </summary>
    CanChangeSettings

    ''' <summary>
    ''' The user cannot change the settings
    ''' </summary>
    CannotChangeSettings

  End Enum
End Namespace
