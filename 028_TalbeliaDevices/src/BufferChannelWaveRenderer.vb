''' <summary>
''' Returns the samples for one page, chosen by its page index, as a Single array.
''' </summary>
Public Interface BufferChannelWaveRenderer
    Function Render(ByVal pageIndex As Integer) As Single()
End Interface
