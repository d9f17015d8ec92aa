Namespace Measurement
    ''' <summary>
    ''' Health of a measurement or an item. Callers name the same health in several spellings;
    ''' those carry the same value.
    ''' </summary>
    Public Enum MeasurementHealth
        Unknown = 0
        Unset = Unknown
        Ok = 1
        Good = Ok
        Healthy = Ok
        Success = Ok
        MeasurementOk = Ok
        Unreliable = 2
        [Error] = 3
        Errors = [Error]
        Fault = [Error]
        Faulty = [Error]
        Faulted = [Error]
        Bad = [Error]
        UnknownError = 4
    End Enum
End Namespace
