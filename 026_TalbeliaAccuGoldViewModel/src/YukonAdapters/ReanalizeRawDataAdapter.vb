' Bridges reanalysis requests between the view-model messenger and a Yukon reanalysis client. A
' RequestReanalizeRawDataMessage has its settings converted and merged into one
' YukonDataDictionary that is passed to the client. When the client raises
' ReanalizingRawDataFinished, the result dictionary becomes either an error state, if it carries
' the digitizer error key, or a newly built SingleMeasurement. A ReanalizingRawDataFinishedMessage
' carrying that state or measurement is then sent back through the messenger. The measurement is
' built in a fixed order: initialise it, translate results and waves, then derive totals and mark
' it finished.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Yukon.YukonClient
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
Public Class ReanalizeRawDataAdapter
    Implements IDisposable

    ''' <summary>
    ''' Result key whose presence marks a failed reanalysis; its value is read as a string and
    ''' looked up in DigitizerStateMap.
    ''' </summary>
    Private Const DigitizerErrorIdentifier = "DigitizerErrorId"

    Private Shared ReadOnly _log As New Logger
    Private ReadOnly _reanalizeRawDataClient As ICanReanalizeRawData
    Private ReadOnly _messenger As IMessenger
    ''' <summary>
    ''' Replaced by every ExtractMeasurement call and read straight afterwards to build the finished
    ''' message; the helper methods all work on this shared instance.
    ''' </summary>
    Private _currentMeasurement As SingleMeasurement
    Private _disposedValue As Boolean

    Public Sub New(reanalizeRawDataClient As ICanReanalizeRawData,
                   messenger As IMessenger)

        _reanalizeRawDataClient = reanalizeRawDataClient
        _messenger = messenger
        ' Both subscriptions hold a reference to this adapter until Dispose removes them.
        AddHandler _reanalizeRawDataClient.ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinished
        _messenger.Register(Of RequestReanalizeRawDataMessage)(Me, AddressOf OnRequestReanalizeRawDataMessage)

    End Sub

    ''' <summary>
    ''' Each setting is a pair that the converter turns into several key/value entries, and all
    ''' entries from all settings are merged into one dictionary before a single reanalysis call is
    ''' made.
    ''' </summary>
    Private Sub OnRequestReanalizeRawDataMessage(msg As RequestReanalizeRawDataMessage)

        Dim converter As New YukonSettingsConverter()
        Dim results As New YukonDataDictionary()

        For Each setting In msg.Settings
            Dim s = converter.Convert(setting.Item1, setting.Item2)
            s.ToList().ForEach(Sub(x) results.Add(x.Key, x.Value))
        Next

        _reanalizeRawDataClient.ReanalizeRawData(results)

    End Sub

    Private Sub OnReanalizingRawDataFinished(sender As Object, e As YukonDataEventArgs)
        _log.Log(LogLevel.Trace, "Enter")
        Dim reanalizeFinshedMessage As ReanalizingRawDataFinishedMessage = New ReanalizingRawDataFinishedMessage(YukonState.Finished)
        ' The error key takes priority, so a result that has it yields only a state and no
        ' measurement is built.
        If e.Results.ContainsKey(DigitizerErrorIdentifier) Then

            Dim state = ExtractYukonState(e.Results)
            reanalizeFinshedMessage = New ReanalizingRawDataFinishedMessage(state)

        Else

            ' This fills _currentMeasurement, which the next line wraps into the message.
            ExtractMeasurement(e.Results)
            reanalizeFinshedMessage = New ReanalizingRawDataFinishedMessage(_currentMeasurement)
        End If

        _messenger.Send(Of ReanalizingRawDataFinishedMessage)(reanalizeFinshedMessage)
    End Sub


    Private Sub ExtractMeasurement(results As YukonDataDictionary)
        _currentMeasurement = New SingleMeasurement()
        InitMeasurement()
        UpdateResultsIfAny(results)
        FinishMeasurement()

    End Sub

    ''' <summary>
    ''' Two lookups: the digitizer string maps to a YukonStateBase, defaulting to
    ''' DigitizerErrorState when the string is unknown. That type then maps to a YukonState; if the
    ''' type itself has no entry, the entry for its direct base type is used. Both branches log at
    ''' Warn level.
    ''' </summary>
    Private Shared Function ExtractYukonState(results As YukonDataDictionary) As YukonState
        Dim yukonState As YukonState = YukonState.Finished
        Dim yukonStateBase As YukonStateBase = New DigitizerErrorState()
        Dim digitizerState = CStr(results(DigitizerErrorIdentifier))

        If DigitizerStateMap.Default.ContainsKey(digitizerState) Then
            yukonStateBase = DigitizerStateMap.Default(digitizerState)
        Else
            _log.Log(LogLevel.Warn, "Unsupported DigitizerState: {0}", digitizerState)
        End If

        If Not YukonStateMap.Default.ContainsKey(yukonStateBase.GetType()) Then
            yukonState = YukonStateMap.Default(yukonStateBase.GetType().BaseType)
            _log.Log(LogLevel.Warn, $"Unknown YukonState '{yukonStateBase.GetType()}' - using fallback '{yukonState}'")
        Else
            yukonState = YukonStateMap.Default(yukonStateBase.GetType())
            _log.Log(LogLevel.Warn, $"Reanalyzing Error: {yukonState}")
        End If

        Return yukonState
    End Function

    ''' <summary>
    ''' Every measurement starts as healthy and Created, with a measurement-stack item naming Yukon
    ''' on the digitizer sensor, plus the two application-version items.
    ''' </summary>
    Private Sub InitMeasurement()
        Dim manipulator = New MeasurementManipulator(_currentMeasurement)
        manipulator.SetHealth(MeasurementHealth.MeasurementOk)
        manipulator.SetState(MeasurementState.Created)
        manipulator.GetOrCreateItemWithValue(ItemTypes.MeasurementStack, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfString("Yukon"))
        AddApplicationVersion(manipulator)
    End Sub

    Private Shared Sub AddApplicationVersion(manipulator As MeasurementManipulator)
        ' GetEntryAssembly returns Nothing when there is no managed entry point, so the executing
        ' assembly is used instead.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
        If assembly Is Nothing Then assembly = Reflection.Assembly.GetExecutingAssembly()

        Dim version = assembly.GetName().Version
        ' All four version parts are joined with dots after the product label.
        Dim applicationVersion = $"Accu-Gold {version.Major}.{version.Minor}.{version.Build}.{version.Revision}"

        ' ProductVersion comes from the file's version resource, so it can hold text that the
        ' numeric Version cannot.
        Dim applicationInformalVersion As String = FileVersionInfo.GetVersionInfo(assembly.Location).ProductVersion

        manipulator.GetOrCreateItemWithValue(ItemTypes.ApplicationVersion,
                                                Sensors.System,
                                                DeviceTypes.AccuGoldUsbDevice,
                                                New ValueOfString(applicationVersion)
                                                )

        manipulator.GetOrCreateItemWithValue(ItemTypes.ApplicationInformalVersion,
                                        Sensors.System,
                                        DeviceTypes.AccuGoldUsbDevice,
                                                New ValueOfString(applicationInformalVersion)
                                                )
    End Sub

    ''' <summary>
    ''' The state moves to Measured only when results exist; an empty dictionary leaves the
    ''' measurement Created until FinishMeasurement advances it.
    ''' </summary>
    Private Sub UpdateResultsIfAny(results As YukonDataDictionary)
        If results.Count > 0 Then

            ' The full dictionary, still including any Waves entry, is converted here, before
            ' UpdateWavesIfAny removes that entry.
            Dim rawResults = New YukonDataToRawResultsConverter().Convert(results)
            Dim resultTranslator As New MeasurementResultTranslator(_currentMeasurement)
            resultTranslator.UpdateResults(rawResults)
            UpdateWavesIfAny(results)

            Dim measurementManipulator As New MeasurementManipulator(_currentMeasurement)
            measurementManipulator.SetState(MeasurementState.Measured)
        End If

    End Sub

    Private Sub UpdateWavesIfAny(results As YukonDataDictionary)
        If results.ContainsKey("Waves") Then

            ' Waves is expected to be a nested dictionary; TryCast yields Nothing if it holds
            ' anything else.
            Dim waves = TryCast(results.Item("Waves"), YukonDataDictionary)

            Dim rawResultConverter = New YukonDataToRawResultsConverter
            Dim rawWaves = rawResultConverter.Convert(waves)

            ' This removes the key from the caller's dictionary, so the non-wave data converted on
            ' the next line excludes the wave entries.
            results.Remove("Waves")
            Dim rest = rawResultConverter.Convert(results)

            ' Wave translation needs at least one converted wave; the remaining results are passed
            ' along with the waves.
            If rawWaves.Count > 0 Then
                Dim waveTranslatorFactory As New MeasurementWaveResultTranslatorFactory(Of MeasurementFullWaveResultTranslator)
                Dim waveTranslator = waveTranslatorFactory.Create(_currentMeasurement)
                waveTranslator.UpdateWaveResults(rest, rawWaves)
            End If
        End If
    End Sub

    ''' <summary>
    ''' State goes ResultsAnalyzed, then totals are derived, then Finished, so the totals are added
    ''' between those two states.
    ''' </summary>
    Private Sub FinishMeasurement()
        Dim manipulator = New MeasurementManipulator(_currentMeasurement)
        manipulator.SetState(MeasurementState.ResultsAnalyzed)
        ' Calculate total Pulse Count if not provided by Wi-Fi Modem
        AddTotalPulseCount(_currentMeasurement)
        AddTotalDuration(_currentMeasurement)
        AddTotalDose(_currentMeasurement)
        manipulator.SetState(MeasurementState.Finished)
    End Sub

    ''' <summary>
    ''' Every Dose item, not only the first, gets a TotalDose copy with the same value, sensor and
    ''' device type. No check is made for an existing TotalDose.
    ''' </summary>
    Private Shared Sub AddTotalDose(measurement As SingleMeasurement)
        For Each item As MeasurementItem In measurement.MeasurementItemCollection.Items(ItemTypes.Dose)
            If item IsNot Nothing Then
                Dim doseValue As ValueOfDouble = CType(item.Result, ValueOfDouble)
                Dim totalDoseIdentifierTriple As New MeasurementItemIdentifierTriple(ItemTypes.TotalDose, item.IdentifierTriple.SensorType, item.IdentifierTriple.DeviceType)
                Dim totalDose As New MeasurementItem(doseValue, totalDoseIdentifierTriple)

                measurement.MeasurementItemCollection.Add(totalDose)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Only the first Duration item is used, and it is stored in seconds on the digitizer sensor;
    ''' for example, a Duration of 12.5 gives a TotalDuration of 12.5 s.
    ''' </summary>
    Private Shared Sub AddTotalDuration(measurement As SingleMeasurement)
        ' Calculate total Duration if not provided 
        If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalDuration) Then
            Dim mi = measurement.MeasurementItemCollection.Items(ItemTypes.Duration).FirstOrDefault()
            If mi IsNot Nothing Then
                Dim measurementWrapper As New MeasurementWrapper(measurement)
                measurementWrapper.SetMeasurementResult(ItemTypes.TotalDuration,
                                                        Sensors.Digitizer,
                                                        StandardUnits.Second,
                                                        (CType(mi.Result, ValueOfDouble)).Data)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the first PulseCount item is copied, converted to Integer; for example, a PulseCount of
    ''' 42 becomes TotalPulseCount 42 on the digitizer sensor. An existing TotalPulseCount is left
    ''' untouched.
    ''' </summary>
    Private Shared Sub AddTotalPulseCount(measurement As SingleMeasurement)
        If measurement IsNot Nothing Then
            If Not measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.TotalPulseCount) Then
                Dim mi = measurement.MeasurementItemCollection.Items(ItemTypes.PulseCount).FirstOrDefault()
                If mi IsNot Nothing Then
                    Dim totalPulseCount As Integer = CType(mi.Result.Data, Integer)
                    Dim measurementWrapper As MeasurementWrapper = New MeasurementWrapper(measurement)
                    measurementWrapper.SetMeasurementResult(ItemTypes.TotalPulseCount, Sensors.Digitizer, New ValueOfInteger(totalPulseCount))
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' A second call does nothing; the event handler and messenger registration are removed only on
    ''' the first call with disposing True.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                RemoveHandler _reanalizeRawDataClient.ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinished
                _messenger.Unregister(Of RequestReanalizeRawDataMessage)(Me, AddressOf OnRequestReanalizeRawDataMessage)

            End If

            _disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
