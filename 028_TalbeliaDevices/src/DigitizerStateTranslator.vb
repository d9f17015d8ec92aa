Imports Obdedex.MeasurementFramework.Device

''' <summary>
''' Translates the state the digitizer reports into the device state the measurement framework
''' shows.
''' </summary>
Public Class DigitizerStateTranslator

    ''' <summary>
    ''' This is a pure mapping that holds no state, so one instance can be shared.
    ''' </summary>
    Public Function TranslateDigitizerStateToDeviceState(digitizerState As DigitizerState) As DeviceState
        Select Case digitizerState
            ' Init and Command both show as Initializing.
            Case DigitizerState.Init, DigitizerState.Command
                Return DeviceState.Initializing
            Case DigitizerState.Wait
                Return DeviceState.Open
            Case DigitizerState.ZeroInit
                Return DeviceState.ZeroInit
            Case DigitizerState.ZeroRefine
                Return DeviceState.ZeroRefine
            Case DigitizerState.ZeroStabilize
                Return DeviceState.ZeroStabilize
            Case DigitizerState.RadiationMeasurement
                Return DeviceState.Measurement
            Case DigitizerState.Error
                Return DeviceState.ErrorState
            ' Any state not listed above returns Undefined instead of throwing.
            Case Else
                Return DeviceState.Undefined
        End Select
    End Function

End Class
