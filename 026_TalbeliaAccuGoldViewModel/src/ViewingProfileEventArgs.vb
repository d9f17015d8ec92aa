''' <summary>
''' Carries one viewing profile to event handlers; the constructor stores the given profile, and the
''' read-only property returns that same reference.
''' </summary>
Public Class ViewingProfileEventArgs
    Inherits EventArgs

    Private _viewingProfile As Obdedex.MeasurementFramework.Profiles.ViewingProfile

    Public ReadOnly Property ViewingProfile As Obdedex.MeasurementFramework.Profiles.ViewingProfile
        Get
            Return _viewingProfile
        End Get
    End Property

    Public Sub New(ByVal data As Obdedex.MeasurementFramework.Profiles.ViewingProfile)
        _viewingProfile = data
    End Sub

End Class
