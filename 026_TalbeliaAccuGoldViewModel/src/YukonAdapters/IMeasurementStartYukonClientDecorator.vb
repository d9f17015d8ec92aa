Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
    ''' <summary>
    ''' The session control and measurement recording of a decorator that may start recording
    ''' right after the session started; disposing it detaches it from the recorder.
    ''' </summary>
    Public Interface IMeasurementStartYukonClientDecorator
        Inherits IControlAYukonSessionWithActionAfterStart, IRecordMeasurements, IDisposable
    End Interface
End Namespace
