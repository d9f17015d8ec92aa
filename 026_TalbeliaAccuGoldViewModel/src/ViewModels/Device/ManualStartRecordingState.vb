Namespace ViewModels.Device
  ''' <summary>
  ''' NotAvailable is value 0 and therefore the default of an unset field.
  ''' </summary>
  Public Enum ManualStartRecordingState

    ''' <summary>
    ''' Not available
    ''' </summary>
    NotAvailable

    ''' <summary>
    ''' Control for manual start recording start is physical disabled
    ''' </summary>
    Disabled

    ''' <summary>
    ''' Control for manual start recording start is physical enabled
    ''' </summary>
    Enabled

  End Enum
End Namespace
