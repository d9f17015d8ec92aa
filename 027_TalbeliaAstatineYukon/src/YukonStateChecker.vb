' Classifies a YukonState as online, error or idle by checking whether it appears in three fixed
' lists shared by all callers. Each public function builds the lists on first use through Init and
' then answers with a list lookup. The three categories overlap rather than partition the states:
' most digitizer and profile error codes count as online, error and idle at once. A state in none
' of the lists, such as Offline or Connecting, yields False from every function. Callers therefore
' ask the one question they need instead of treating the answers as exclusive.
Imports Talbelia.Yukon.YukonClient.Contracts

Public NotInheritable Class YukonStateChecker
    ''' <summary>
    ''' Lookup set for IsOnlineState. Besides the working states it holds most digitizer, profile
    ''' and file-transfer errors, so a True answer does not rule out an error.
    ''' </summary>
    Private Shared _onlineStates As List(Of YukonState)
    ''' <summary>
    ''' Lookup set for IsErrorState. Every entry is an Error value, so no working state such as
    ''' Measuring is counted. It adds Error and the host, connection and Wi-Fi errors that the
    ''' online set lacks.
    ''' </summary>
    Private Shared _errorStates As List(Of YukonState)
    ''' <summary>
    ''' Lookup set for IsIdleState. It mixes finished or waiting states (RawReplayFinished,
    ''' ProfileMeasurementCountReached, Connected, Ready, SleepPending) with most error codes. It
    ''' leaves out busy states such as Measuring and errors such as ErrorHostNotFound.
    ''' </summary>
    Private Shared _idleStates As List(Of YukonState)

    'unused private constructor
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Creates fresh lists and fills all three, so one call serves every Is* function. Calling it
    ''' again replaces the lists with new ones of the same content.
    ''' </summary>
    Private Shared Sub Init()
        _onlineStates = New List(Of YukonState)()
        _errorStates = New List(Of YukonState)()
        _idleStates = New List(Of YukonState)()
        ' Working states come first, then the device-side errors. Host, connection and Wi-Fi
        ' errors are left out, so ErrorDigitizerConnectionLost is online but ErrorHostNotFound is
        ' not.
        With _onlineStates
            .Add(YukonState.Connected)
            .Add(YukonState.ReadingCalibration)
            .Add(YukonState.ZeroInitializing)
            .Add(YukonState.ZeroStabilizing)
            .Add(YukonState.SleepPending)
            .Add(YukonState.Ready)
            .Add(YukonState.Measuring)
            .Add(YukonState.RetrievingResults)
            .Add(YukonState.ApplyingSettings)
            .Add(YukonState.DownloadingWave)
            .Add(YukonState.Stopping)
            .Add(YukonState.ReanalizingRawData)
            .Add(YukonState.ErrorDownloadingWaveFailed)
            .Add(YukonState.ErrorApplyingSettingsFailed)
            .Add(YukonState.ErrorDigitizerGeneral)
            .Add(YukonState.ErrorDigitizerNotConnected)
            .Add(YukonState.ErrorDigitizerReadingCalibrationsFailed)
            .Add(YukonState.ErrorDigitizerCalibrationMissing)
            .Add(YukonState.ErrorDigitizerNoSensorsConnected)
            .Add(YukonState.ErrorDigitizerSamplingFailed)
            .Add(YukonState.ErrorDigitizerDataLoss)
            .Add(YukonState.ErrorDigitizerZeroOutOfRange)
            .Add(YukonState.ErrorDigitizerConnectionLost)
            .Add(YukonState.ErrorDigitizerNoValidTriggerSensor)
            .Add(YukonState.ErrorDigitizerMaxDurationExceeded)
            .Add(YukonState.ErrorProfileLoadingFailed)
            .Add(YukonState.ErrorDllLoadingFailed)
            .Add(YukonState.ErrorFtdiDriverFailure)
            .Add(YukonState.ErrorSensorChecksumInvalid)
            .Add(YukonState.ErrorAgdmUsbVoltageInsufficient)
            .Add(YukonState.ErrorProfileInvalid)
            .Add(YukonState.ErrorChamberBiasOutOfRange)
            .Add(YukonState.ErrorRawDataFileFailure)
            .Add(YukonState.ErrorSamplesLost)
            .Add(YukonState.ErrorUsbOutOfSync)
            .Add(YukonState.ErrorConverterOverload)
            .Add(YukonState.ErrorAnalyzeFailed)
            .Add(YukonState.ErrorMaBatteryFailure)
            .Add(YukonState.ErrorSensorMissing)
            .Add(YukonState.ErrorCloseUsbFailed)
            .Add(YukonState.ErrorLegacyAgmsNotSupported)
            .Add(YukonState.ErrorOriginalAgmsRequired)
            .Add(YukonState.ErrorFileTransferFailed)
        End With

        ' Only error values belong here. A code such as ErrorDownloadingWaveFailed is also in both
        ' other lists, so it reports True for all three checks.
        With _errorStates
            .Add(YukonState.Error)
            .Add(YukonState.ErrorHostNotFound)
            .Add(YukonState.ErrorHostNotIdleOnConnect)
            .Add(YukonState.ErrorT3NotFound)
            .Add(YukonState.ErrorConnectionAborted)
            .Add(YukonState.ErrorDisconnectingFailed)
            .Add(YukonState.ErrorCommunicationError)
            .Add(YukonState.ErrorDownloadingWaveFailed)
            .Add(YukonState.ErrorApplyingSettingsFailed)
            .Add(YukonState.ErrorT3IsEnteringSleepMode)
            .Add(YukonState.ErrorT3IsPoweringDown)
            .Add(YukonState.ErrorT3IsSwitchedOff)
            .Add(YukonState.ErrorWifiConnectingFailed)
            .Add(YukonState.ErrorDigitizerGeneral)
            .Add(YukonState.ErrorDigitizerNotConnected)
            .Add(YukonState.ErrorDigitizerReadingCalibrationsFailed)
            .Add(YukonState.ErrorDigitizerCalibrationMissing)
            .Add(YukonState.ErrorDigitizerNoSensorsConnected)
            .Add(YukonState.ErrorDigitizerSamplingFailed)
            .Add(YukonState.ErrorDigitizerDataLoss)
            .Add(YukonState.ErrorDigitizerZeroOutOfRange)
            .Add(YukonState.ErrorDigitizerConnectionLost)
            .Add(YukonState.ErrorDigitizerNoValidTriggerSensor)
            .Add(YukonState.ErrorDigitizerMaxDurationExceeded)
            .Add(YukonState.ErrorProfileLoadingFailed)
            .Add(YukonState.ErrorDllLoadingFailed)
            .Add(YukonState.ErrorFtdiDriverFailure)
            .Add(YukonState.ErrorSensorChecksumInvalid)
            .Add(YukonState.ErrorAgdmUsbVoltageInsufficient)
            .Add(YukonState.ErrorProfileInvalid)
            .Add(YukonState.ErrorChamberBiasOutOfRange)
            .Add(YukonState.ErrorRawDataFileFailure)
            .Add(YukonState.ErrorSamplesLost)
            .Add(YukonState.ErrorUsbOutOfSync)
            .Add(YukonState.ErrorConverterOverload)
            .Add(YukonState.ErrorAnalyzeFailed)
            .Add(YukonState.ErrorMaBatteryFailure)
            .Add(YukonState.ErrorSensorMissing)
            .Add(YukonState.ErrorCloseUsbFailed)
            .Add(YukonState.ErrorLegacyAgmsNotSupported)
            .Add(YukonState.ErrorOriginalAgmsRequired)
            .Add(YukonState.ErrorFileTransferFailed)
        End With

        ' Entries are tested only for presence, so their order does not matter.
        ' ErrorDigitizerConnectionLost is in the other two sets but not here, so it counts as
        ' online and error but not idle.
        With _idleStates
            .Add(YukonState.RawReplayFinished)
            .Add(YukonState.ProfileMeasurementCountReached)
            .Add(YukonState.Connected)
            .Add(YukonState.ErrorDownloadingWaveFailed)
            .Add(YukonState.ErrorApplyingSettingsFailed)
            .Add(YukonState.ErrorT3IsEnteringSleepMode)
            .Add(YukonState.Ready)
            .Add(YukonState.SleepPending)
            .Add(YukonState.ErrorDigitizerGeneral)
            .Add(YukonState.ErrorDigitizerNotConnected)
            .Add(YukonState.ErrorDigitizerReadingCalibrationsFailed)
            .Add(YukonState.ErrorDigitizerCalibrationMissing)
            .Add(YukonState.ErrorDigitizerNoSensorsConnected)
            .Add(YukonState.ErrorDigitizerSamplingFailed)
            .Add(YukonState.ErrorDigitizerDataLoss)
            .Add(YukonState.ErrorDigitizerZeroOutOfRange)
            .Add(YukonState.ErrorDigitizerNoValidTriggerSensor)
            .Add(YukonState.ErrorDigitizerMaxDurationExceeded)
            .Add(YukonState.ErrorProfileLoadingFailed)
            .Add(YukonState.ErrorDllLoadingFailed)
            .Add(YukonState.ErrorFtdiDriverFailure)
            .Add(YukonState.ErrorSensorChecksumInvalid)
            .Add(YukonState.ErrorDigitizerDataLoss)
            .Add(YukonState.ErrorDigitizerDataLoss)
            .Add(YukonState.ErrorDigitizerDataLoss)
            .Add(YukonState.ErrorProfileLoadingFailed)
            .Add(YukonState.ErrorDllLoadingFailed)
            .Add(YukonState.ErrorFtdiDriverFailure)
            .Add(YukonState.ErrorSensorChecksumInvalid)
            .Add(YukonState.ErrorAgdmUsbVoltageInsufficient)
            .Add(YukonState.ErrorProfileInvalid)
            .Add(YukonState.ErrorChamberBiasOutOfRange)
            .Add(YukonState.ErrorRawDataFileFailure)
            .Add(YukonState.ErrorSamplesLost)
            .Add(YukonState.ErrorUsbOutOfSync)
            .Add(YukonState.ErrorConverterOverload)
            .Add(YukonState.ErrorAnalyzeFailed)
            .Add(YukonState.ErrorMaBatteryFailure)
            .Add(YukonState.ErrorSensorMissing)
            .Add(YukonState.ErrorCloseUsbFailed)
            .Add(YukonState.ErrorLegacyAgmsNotSupported)
            .Add(YukonState.ErrorOriginalAgmsRequired)
            .Add(YukonState.ErrorFileTransferFailed)
        End With
    End Sub

    ''' <summary>
    ''' Checks only its own list for Nothing, but Init fills all three, so whichever function runs
    ''' first prepares the others. Example: Measuring returns True here, while IsErrorState and
    ''' IsIdleState return False for it.
    ''' </summary>
    Public Shared Function IsOnlineState(state As YukonState) As Boolean
        If _onlineStates Is Nothing Then
            Init()
        End If
        Return _onlineStates.Contains(state)
    End Function

    ''' <summary>
    ''' Example: ErrorT3IsEnteringSleepMode returns True here and from IsIdleState, but False from
    ''' IsOnlineState.
    ''' </summary>
    Public Shared Function IsErrorState(state As YukonState) As Boolean
        If _errorStates Is Nothing Then
            Init()
        End If
        Return _errorStates.Contains(state)
    End Function

    ''' <summary>
    ''' Example: Connected returns True here and from IsOnlineState, and RawReplayFinished is idle
    ''' only. Offline is in no list, so every check returns False for it.
    ''' </summary>
    Public Shared Function IsIdleState(state As YukonState) As Boolean
        If _idleStates Is Nothing Then
            Init()
        End If
        Return _idleStates.Contains(state)
    End Function
End Class
