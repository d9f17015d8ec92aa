''' <summary>
''' Lets a device report support for, list, and set its end-of-exposure delay.
''' </summary>
Public Interface ICanChangeEndOfExposureDelay
    ReadOnly Property IsEndOfExposureDelaySupported As Boolean
    Property EndOfExposureDelay As EndOfExposureDelay
    ReadOnly Property EndOfExposureDelays As ObjectModel.ObservableCollection(Of EndOfExposureDelay)
End Interface
