Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
    ''' <summary>
    ''' The session control and measurement recording that a raw replay (or reanalyze) decorator
    ''' puts in front of the Yukon client; disposing it detaches it from the recorder.
    ''' </summary>
    Public Interface IRawReplayModeYukonClientDecorator
        Inherits IControlAYukonSessionWithActionAfterStart, IRecordMeasurements, IDisposable
    End Interface
End Namespace
