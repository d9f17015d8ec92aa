Imports Obdedex.MeasurementFramework.Units

Namespace Values

    ''' <summary>
    ''' Samples of a wave, the time of the first sample and the time between samples (seconds).
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class WaveData

        Public Sub New(wave As Single(), startTime As Double, sampleInterval As Double)
            Me.Wave = wave
            Me.StartTime = startTime
            Me.SampleInterval = sampleInterval
        End Sub

        <DataMember>
        Public Property Wave As Single()
        <DataMember>
        Public Property StartTime As Double
        <DataMember>
        Public Property SampleInterval As Double

    End Class

    ''' <summary>
    ''' The wave as shown: the recorded wave itself or a changed form of it. It keeps the start time
    ''' of the wave it was made from.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    <KnownType(GetType(IdentityWave))>
    <KnownType(GetType(BandwidthFilteredWave))>
    Public MustInherit Class AlteredWaveData

        Protected Sub New(source As WaveData)
            Wave = source.Wave
            StartTime = source.StartTime
            SampleInterval = source.SampleInterval
        End Sub

        <DataMember>
        Public Property Wave As Single()
        <DataMember>
        Public Property StartTime As Double
        <DataMember>
        Public Property SampleInterval As Double

        Public Overridable ReadOnly Property Description As String
            Get
                Return String.Empty
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The recorded wave unchanged.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class IdentityWave
        Inherits AlteredWaveData

        Public Sub New(source As WaveData)
            MyBase.New(source)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Original wave"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A wave limited to a bandwidth. It keeps the original samples, so every filtering starts from
    ''' them and a new bandwidth replaces the earlier result rather than filtering it again. The
    ''' filter itself is the action given to FilterWave; it stores its result through SetValues.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class BandwidthFilteredWave
        Inherits AlteredWaveData

        Public Sub New(originalWaveData As WaveData)
            MyBase.New(originalWaveData)
            Me.OriginalWaveData = originalWaveData
        End Sub

        <DataMember>
        Public Property OriginalWaveData As WaveData

        ''' <summary>
        ''' Bandwidth of the last filtering in hertz, 0 before the first.
        ''' </summary>
        <DataMember>
        Public Property BandwidthHertz As Integer

        Public Sub FilterWave(filter As Action(Of BandwidthFilteredWave))
            filter(Me)
        End Sub

        Public Sub SetValues(wave As Single(), sampleInterval As Double, bandwidthHertz As Integer)
            Me.Wave = wave
            Me.SampleInterval = sampleInterval
            Me.BandwidthHertz = bandwidthHertz
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return $"Bandwidth filtered ({BandwidthHertz} Hz)"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A wave result. AlteredWave is the wave as shown; new data resets it to the data itself.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public Class ValueOfWave
        Inherits ValueWithPrecisionAndUnit(Of WaveData)

        Public Sub New(significantDigits As Integer, unit As AtomUnit)
            MyBase.New(significantDigits, unit)
        End Sub

        Public Sub New(data As WaveData, significantDigits As Integer, unit As AtomUnit)
            MyBase.New(data, significantDigits, unit)
            AlteredWave = If(data Is Nothing, Nothing, New IdentityWave(data))
        End Sub

        <DataMember>
        Public Property AlteredWave As AlteredWaveData

        Public Overrides Sub SetData(data As WaveData)
            MyBase.SetData(data)
            AlteredWave = If(data Is Nothing, Nothing, New IdentityWave(data))
        End Sub

    End Class

End Namespace
