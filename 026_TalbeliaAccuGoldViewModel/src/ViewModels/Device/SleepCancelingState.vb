Namespace ViewModels.Device
  ''' <summary>
  ''' NotAvailable is value 0, so cancelling is off until CanCancel is set.
  ''' </summary>
  Public Enum SleepCancelingState

    ''' <summary>
    ''' Not available
    ''' </summary>
    NotAvailable

    ''' <summary>
    ''' Control for the zero observing interruption is physical enabled
    ''' </summary>
    CanCancel


  End Enum
End Namespace
