' Wraps a preview wave as altered wave data with a localized description, copying its samples and
' sample interval. It is data-contract serializable under a fixed name and namespace.
Imports Obdedex.MeasurementFramework.Values
Imports System.Runtime.Serialization
Imports DeviceStrings = Talbelia.Astatine.Klondike.My.Resources.DeviceStrings

<DataContract(Name:="NuggetPreviewWave", [Namespace]:="http://ns.obdedex.de/MMF/")>
Public Class NuggetPreviewWave
    Inherits AlteredWaveData

    Public Overrides ReadOnly Property Description As String
        Get
            Return DeviceStrings.NuggetPreviewWaveDescription
        End Get
    End Property

    Public Sub New(previewWave As WaveData)
        MyBase.New(previewWave)

        Wave = previewWave.Wave
        SampleInterval = previewWave.SampleInterval
    End Sub
End Class
