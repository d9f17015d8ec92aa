Namespace ViewModels.Device
  ''' <summary>
  ''' Same members in the same order as ManualStartRecordingState, so a cast between the two keeps
  ''' the meaning.
  ''' </summary>
  Public Enum ManualStopRecordingState

    ''' <summary>
    ''' Not available
    ''' </summary>
    NotAvailable

    ''' <summary>
    ''' Control for manual start/stop recording is physical disabled
    ''' </summary>
    Disabled

    ''' <summary>
    ''' Control for manual start/stop recording is physical enabled
    ''' </summary>
    Enabled

  End Enum
End Namespace
