' Contract for reporting the current license state as a LicenseType value.
Namespace Contract
    Public Interface ITrackMetadata
        Sub TrackLicenseData(licenseType As LicenseType)
    End Interface
End Namespace
