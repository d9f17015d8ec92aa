Namespace ViewModels.Device
  ''' <summary>
  ''' NotAvailable is value 0, so skipping is off until CanSkip is set.
  ''' </summary>
  Public Enum StabilizationSkippingState

    ''' <summary>
    ''' Not available
    ''' </summary>
    NotAvailable

    ''' <summary>
    ''' Control for skipping the stabilizing zero status is physical enabled
    ''' </summary>
    CanSkip

  End Enum
End Namespace
