' License states reported through ITrackMetadata.TrackLicenseData; the values are explicit
' integers, so existing numbers stay fixed when members are added.
Namespace Contract
    Public Enum LicenseType As Integer
        ''' <summary>
        ''' Zero is the default value for an unset LicenseType.
        ''' </summary>
        Undefined = 0
        Licensed = 1
        Evaluation = 2
        EvaluationExtended = 3
        EvaluationExpired = 4
        Freeware = 5
        Registered = 6
        NotForResale = 7
        TemporaryActivation = 8
        TrialMode = 9
        TrialModeOffline = 10
        TrialExpired = 11
        PostponedOnline = 12
        Unlocked = 13
    End Enum
End Namespace
