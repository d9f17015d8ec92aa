''' <summary>
''' Carries one measurement session to event handlers; the constructor stores it as given, and the
''' read-only property returns that same reference.
''' </summary>
Public Class MeasurementSessionEventArgs
    Inherits EventArgs

    Private _measurementSession As Obdedex.MeasurementFramework.Session.MeasurementSession

    Public ReadOnly Property MeasurementSession As Obdedex.MeasurementFramework.Session.MeasurementSession
        Get
            Return _measurementSession
        End Get
    End Property

    Public Sub New(ByVal measurementSession As Obdedex.MeasurementFramework.Session.MeasurementSession)
        _measurementSession = measurementSession
    End Sub

End Class
