Namespace Contract
    ''' <summary>
    ''' Opt-out is held per user and per application. The development stage has its own opt-in.
    ''' </summary>
    Public Interface IHandleTheOptOut
        ''' <summary>
        ''' Users have the power to optout. This allows to hide them from the analytic.
        ''' </summary>
        Function UserHasCompletelyOptedOut() As Boolean

        ''' <summary>
        ''' Users have the power to opt in in the development optout stage.
        ''' After this optin they will be included in the analytics.
        ''' </summary>
        Function UserHasOptedForDevelopment() As Boolean

        Sub UserOptOut()
        Sub UserOptIn()

        Sub ClearUserOptSetting()

        Sub OptInForDevelopment()
        Sub OptOutFromDevelopment()

        Property ApplicationOptOut As Boolean
    End Interface
End Namespace
