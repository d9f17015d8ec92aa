' Which of the two buttons the start/stop control shows.
Namespace ViewModels.Device
    Public Enum StartStopButtonState
        ShowStartButton
        ShowStopButton
    End Enum
End Namespace
