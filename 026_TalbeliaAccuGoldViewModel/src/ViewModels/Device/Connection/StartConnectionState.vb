Namespace ViewModels.Device.Connection
  ''' <summary>
  ''' NotAvailable is value 0 and therefore the default before initialization.
  ''' </summary>
  Public Enum StartConnectionState

    ''' <summary>
    ''' Not available - not initialized object
    ''' </summary>
    NotAvailable

    ''' <summary>
    ''' Control for manual start is physicaly disabled
    ''' </summary>
    Disabled

    ''' <summary>
    ''' Control for manual start is physicaly enabled
    ''' </summary>
    Enabled

    ''' <summary>
    ''' Control for manual start is busy
    ''' </summary>
    Busy

  End Enum
End Namespace
