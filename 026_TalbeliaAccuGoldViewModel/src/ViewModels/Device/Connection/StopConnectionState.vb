Namespace ViewModels.Device.Connection
  ''' <summary>
  ''' Same members and order as StartConnectionState, so a cast keeps the meaning. NotAvailable is
  ''' the default.
  ''' </summary>
  Public Enum StopConnectionState

    ''' <summary>
    ''' Not available - not initialized object
    ''' </summary>
    NotAvailable

    ''' <summary>
    ''' Control for stopping connection is physicaly disabled
    ''' </summary>
    Disabled

    ''' <summary>
    ''' Control for stopping connection is physicaly enabled
    ''' </summary>
    Enabled

    ''' <summary>
    ''' Control for stopping connection is busy
    ''' </summary>
    Busy

  End Enum
End Namespace
