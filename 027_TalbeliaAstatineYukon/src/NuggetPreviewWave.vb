' Wraps a preview wave as altered wave data, serialized by data contract and described by a
' localized preview text.
Imports System.Runtime.Serialization
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Yukon.My.Resources

<DataContract(Name:="NuggetPreviewWave", Namespace:="http://ns.obdedex.de/MMF/")>
Public Class NuggetPreviewWave
    Inherits AlteredWaveData

    ''' <summary>
    ''' After base construction, copies the samples and the sample interval from the source wave
    ''' onto the base.
    ''' </summary>
    Public Sub New(previewWave As WaveData)
        MyBase.New(previewWave)
        MyBase.Wave = previewWave.Wave
        MyBase.SampleInterval = previewWave.SampleInterval
    End Sub

    Public Overrides ReadOnly Property Description As String
        Get
            Return DeviceStrings.PreviewWaveDescription
        End Get
    End Property
End Class
