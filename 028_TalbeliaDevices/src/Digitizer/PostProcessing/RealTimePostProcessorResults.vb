Namespace Digitizer.PostProcessing

    ''' <summary>
    ''' Positions in the realtime output array the digitizer driver fills (the layout
    ''' RealtimeValuesRaw reads).
    ''' </summary>
    Public Enum RealTimePostProcessorResults
        AGMSDose = 12
    End Enum

End Namespace
