' Declares rendering of one page, chosen by index, into a Single array.
Imports Talbelia.Devices.Digitizer

Namespace Digitizer.PostProcessing
    Public Interface BufferChannelWaveRenderer
        Function Render(pageIndex As Integer) As Single()
    End Interface
End Namespace
