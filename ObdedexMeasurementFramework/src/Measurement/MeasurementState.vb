Namespace Measurement
    ''' <summary>
    ''' Life cycle of a measurement, in order. The recorders of the device generations name the
    ''' same stage differently (Klondike: Prepared, Gathering, Finished; Yukon: Initializing,
    ''' Measuring, Finishing, Finished); those names carry the same value.
    ''' </summary>
    Public Enum MeasurementState
        Created = 0
        Initializing = 1
        Entering = Initializing
        Prepared = Initializing
        Ready = Initializing
        Starting = 2
        Measuring = 3
        Measurement = Measuring
        Gathering = Measuring
        Measured = 4
        Stable = Measured
        Finishing = 5
        Leaving = Finishing
        ResultsAnalyzed = 6
        Finished = 7
        Completed = Finished
        Done = Finished
        Displayed = 8
        MeasurementDeleted = 9
    End Enum
End Namespace
