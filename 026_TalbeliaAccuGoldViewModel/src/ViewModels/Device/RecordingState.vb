Namespace ViewModels.Device
  ''' <summary>
  ''' Same members and order as ManualStopRecordingState, but a distinct type; a cast keeps the
  ''' meaning.
  ''' </summary>
  Public Enum RecordingState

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
