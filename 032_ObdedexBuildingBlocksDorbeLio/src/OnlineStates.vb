''' <summary>
''' Enumeration of online states that expresses the result of the online state checks
''' </summary>
Public Enum OnlineStates
    ''' <summary>
    ''' Undefined
    ''' </summary>
    Undefined = 0
    ''' <summary>
    ''' Online
    ''' </summary>
    Online = 1
    ''' <summary>
    ''' Offline
    ''' </summary>
    Offline = 2
    ''' <summary>
    ''' UpdateServerOffline
    ''' </summary>
    UpdateServerOffline = 3
    ''' <summary>
    ''' Exceptioin occured while the Onlinestate is processing.
    ''' </summary>
    ExceptionOccurred = 4
    ''' <summary>
    ''' The update server answered with an error.
    ''' </summary>
    ServerError = 5
    ''' <summary>
    ''' Older name of Offline
    ''' </summary>
    NoInternet = Offline
    ''' <summary>
    ''' Older name of UpdateServerOffline
    ''' </summary>
    NoUpdateServer = UpdateServerOffline
End Enum
