' Writes the aux sensor's light result into the measurement. If the configuration marks aux as
' irrelevant, nothing is touched. An out-of-range state sets a fault and removes both rate items.
' An in-range state stores the realtime aux value as luminance or illuminance and removes the
' other rate item. MeasurementWrapper, SensorStates, RawConfiguration and RealtimeOutputs must all
' be set before AddResult is called.
Imports Obdedex.MeasurementFramework

Public Class AuxPostProcessor

    ''' <summary>
    ''' Index into RealtimeOutputs from which both conversions read the aux value, so
    ''' RealtimeOutputs needs at least three elements.
    ''' </summary>
    Private Const AuxRate As Integer = 2

    Private ReadOnly _sampleInterval As Double = DigitizerRawConfiguration.SampleInterval
    Private _MeasurementWrapper As IMeasurementWrapper
    Private _SensorStates As DigitizerSensorStates
    Private _RawConfiguration As DigitizerRawConfiguration
    Private _RealtimeOutputs As Double()

#Region "properties"

    Public Property MeasurementWrapper() As IMeasurementWrapper
        Get
            Return _MeasurementWrapper
        End Get
        Set(ByVal value As IMeasurementWrapper)
            _MeasurementWrapper = value
        End Set
    End Property

    Public Property SensorStates() As DigitizerSensorStates
        Get
            Return _SensorStates
        End Get
        Set(ByVal value As DigitizerSensorStates)
            _SensorStates = value
        End Set
    End Property

    Public Property RawConfiguration() As DigitizerRawConfiguration
        Get
            Return _RawConfiguration
        End Get
        Set(ByVal value As DigitizerRawConfiguration)
            _RawConfiguration = value
        End Set
    End Property

    Public Property RealtimeOutputs() As Double()
        Get
            Return _RealtimeOutputs
        End Get
        Set(ByVal value As Double())
            _RealtimeOutputs = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The relevance check comes first, so an irrelevant aux sensor leaves any existing luminance
    ''' or illuminance items as they are.
    ''' </summary>
    Public Sub AddResult()
        If Not RawConfiguration.IsSensorRelevant(Sensor.Aux) Then
            ' don't set any results
            Return
        End If
        If SensorStates.IsAuxOutOfRange() Then
            HandleOutOfRange()
        Else
            HandleInRange()
        End If
    End Sub

    ''' <summary>
    ''' Marks the light sensor out of range and records the fault, then clears both rate items so no
    ''' stale value remains alongside the error.
    ''' </summary>
    Private Sub HandleOutOfRange()
        MeasurementWrapper.SetSensorOutOfRange(Sensors.Light)
        MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorAuxOutOfRange)
        ClearAll()
    End Sub

    Private Sub ClearAll()
        MeasurementWrapper.RemoveIfPresent(ItemTypes.IlluminanceRate)
        MeasurementWrapper.RemoveIfPresent(ItemTypes.LuminanceRate)
    End Sub

    ''' <summary>
    ''' Luminance wins when both meters are relevant; with neither relevant, both rate items are
    ''' removed.
    ''' </summary>
    Private Sub HandleInRange()
        If RawConfiguration.IsSensorRelevant(Sensor.LuminanceMeter) Then
            ConvertLuminance()
        ElseIf RawConfiguration.IsSensorRelevant(Sensor.IlluminanceMeter) Then
            ConvertIlluminance()
        Else
            ClearAll()
        End If
    End Sub

    Private Sub ConvertIlluminance()
        Dim aux As Double = RealtimeOutputs(AuxRate)

        MeasurementWrapper.SetIlluminanceResult(aux)
        MeasurementWrapper.RemoveIfPresent(ItemTypes.LuminanceRate)
    End Sub


    Private Sub ConvertLuminance()
        Dim aux As Double = RealtimeOutputs(AuxRate)

        MeasurementWrapper.SetLuminanceResult(aux)
        MeasurementWrapper.RemoveIfPresent(ItemTypes.IlluminanceRate)
    End Sub

End Class
