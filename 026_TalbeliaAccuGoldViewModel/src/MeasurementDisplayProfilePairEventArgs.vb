' Carries one MeasurementDisplayProfilePair as event data: the constructor stores it as given and
' the read-only property returns it, with no null check.
Imports Obdedex.MeasurementFramework.Profiles

Public Class MeasurementDisplayProfilePairEventArgs
  Inherits EventArgs

#Region "Properties"
  Private _measurementDisplayProfilePair As MeasurementDisplayProfilePair
  Public ReadOnly Property MeasurementDisplayProfilePair As MeasurementDisplayProfilePair
    Get
      Return _measurementDisplayProfilePair
    End Get
  End Property
#End Region

  Public Sub New(ByVal data As MeasurementDisplayProfilePair)
    _measurementDisplayProfilePair = data
  End Sub

End Class
