Imports System.Threading
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement

''' <summary>
''' Creates an acquisition thread and runs the actual Measurement Loop.
''' </summary>
Public Class MeasurementLoop
    Implements IDisposable

    Private Shared ReadOnly Log As Logger = New Logger("Talbelia.Devices.MeasurementLoop")

    ''' <summary>
    ''' Holds the result of the last Run call only, and is reset to 0 at the start of each block
    ''' loop.
    ''' </summary>
    Private _blockErrorCode As Integer
    Private _consecutiveChamberZeroErrorCount As Integer
    Private _isDisposed As Boolean
    Private _lastChamberZero As Double
    Private _maxLoopCycleTime As Long
    Private _measureLoopThread As Thread
    Private _measureLoopThreadCancelSignal As Boolean
    Private _minLoopCycleTime As Long

    Private _signalChamberNotStable As Boolean
    Private _signalLoopErrorOccurred As Boolean
    Private _signalMeasurementCycleEnd As Boolean

    ''' <summary>
    ''' An array representing a Talbelia specific data type 'RunInfo' containing diagnostic
    ''' measures from the driver code. As we can't peak into this type we create
    ''' it as an integer array.
    ''' </summary>
    Private ReadOnly _runInfo As Integer() = New Integer(8) {}

    Private _triggerSampleCount As Long
    Protected _wasFirstMeasureBlockHandled As Boolean
    Private _zeroRefineBuffer As Double(,)

    ''' <summary>
    ''' With this value, three chamber zero errors are tolerated and the fourth throws.
    ''' </summary>
    Private Const MaxToleratedConsecutiveZeroErrors As Integer = 3

#Region "All requiered property connections from the outside"
    '############### HERE STARTS THE LIST OF PROPERTIES WHICH MUST BE CONNECTED FROM OUTSIDE #####################
    ''' <summary>
    ''' Must be connected from outside. Warning: The prepared raw configuration class
    ''' should not be changed after connection to the measurement loop, even if that
    ''' would be possible technically. Changes will not be honored until next acquisition cycle.
    ''' </summary>
    Public Property RawConfiguration As DigitizerRawConfiguration

    ''' <summary>
    ''' Must be connected from outside. This sync object is used for Monitor lock
    ''' in every native code interface situation.
    ''' </summary>
    Public Property NativeCallSyncObject As Object

    ''' <summary>
    ''' Must be connected from outside. The native code library handle.
    ''' </summary>
    Public Property FtdiHandle As Integer

    ''' <summary>
    ''' Must be connected from outside. The output array containing at least one block sized array of digitized sensor samples.
    ''' </summary>
    Public Property Buffer As Single(,)

    ''' <summary>
    ''' Must be connected from outside. The output array containing at most twice the block count of the digitized samples plus two offset rows for zero values.
    ''' </summary>
    Public Property BlockAverages As Double(,)

    ''' <summary>
    ''' Must be shared access with measure calculation system and retrieved and locked before use.
    ''' </summary>
    Protected _measurementState As MeasurementState = MeasurementState.None

    ''' <summary>
    ''' Shared sync object between threads. Lock before use.
    ''' </summary>
    Public Property TriggerAndChamberLockObject As Object

    ''' <summary>
    ''' Shared user settings object, access only with TriggerAndChamberLockObject locked.
    ''' </summary>
    Public Property TriggerSettings As TriggerSettings

    ''' <summary>
    ''' Shared user settings object, access only with TriggerAndChamberLockObject locked.
    ''' </summary>
    Public Property ChamberSettings As ChamberSettings

    ''' <summary>
    ''' Index 6 is read as the chamber zero, and index 8 goes into the zero refine buffer.
    ''' </summary>
    Public Property ZeroAcc As Double()

    ''' <summary>
    ''' Element 0 above zero is taken as a new real-time result being available.
    ''' </summary>
    Public Property RealTimeOutputs As Double()
#End Region

    Private _CurrentMeasurement As SingleMeasurement
    Private _MmfDevice As Device.MeasurementDevice
    Private _MonitoringSensors As SingleMeasurement
    Private _MonitoringWrapper As MeasurementWrapper
    Protected _realTimeValueConverter As RealtimeMeasurementConverter
    Private _SensorStates As DigitizerSensorStates
    Private _KVStackCalibration As KVStackCalibration
    ''' <summary>
    ''' Might be needed later for breaking the block loop when recalibration is needed. Technically not needed for now.
    ''' </summary>
    Private _ChamberWasStabilized As Boolean
    Private _IsPrePulseModeEnabled As Boolean
    Private _multiSensorCorrection As MultiSensorCorrection

    Public Property CurrentMeasurement As SingleMeasurement
        Get
            Return _CurrentMeasurement
        End Get
        Set(ByVal value As SingleMeasurement)
            _CurrentMeasurement = value
        End Set
    End Property

    Public Property MmfDevice As Device.MeasurementDevice
        Get
            Return _MmfDevice
        End Get
        Set(ByVal value As Device.MeasurementDevice)
            _MmfDevice = value
        End Set
    End Property

    Public Property MonitoringWrapper As MeasurementWrapper
        Get
            Return _MonitoringWrapper
        End Get
        Set(ByVal value As MeasurementWrapper)
            _MonitoringWrapper = value
        End Set
    End Property

    Public Property MonitoringSensors As SingleMeasurement
        Get
            Return _MonitoringSensors
        End Get
        Set(ByVal value As SingleMeasurement)
            _MonitoringSensors = value
        End Set
    End Property

    Public Property SensorStates As DigitizerSensorStates
        Get
            Return _SensorStates
        End Get
        Set(ByVal value As DigitizerSensorStates)
            _SensorStates = value
        End Set
    End Property

    ''' <summary>
    ''' This is the shared buffer between the Measurement Protocol and the loop
    ''' </summary>
    Public Property KVStackCalibration As KVStackCalibration
        Get
            Return _KVStackCalibration
        End Get
        Set(ByVal value As KVStackCalibration)
            _KVStackCalibration = value
        End Set
    End Property

    ''' <summary>
    ''' This is the shared correction object between Measurement Protocol and the loop.
    ''' </summary>
    Public Property MultiSensorCorrection As MultiSensorCorrection
        Get
            Return _multiSensorCorrection
        End Get
        Set(ByVal value As MultiSensorCorrection)
            _multiSensorCorrection = value
            ' The converter exists only after Start; before that the value is kept here and
            ' handed over in Start.
            If _realTimeValueConverter IsNot Nothing Then
                _realTimeValueConverter.MultiSensorCorrection = value
            End If
        End Set
    End Property

    Public Property ChamberWasStabilized As Boolean
        Get
            Return _ChamberWasStabilized
        End Get
        Set(ByVal value As Boolean)
            _ChamberWasStabilized = value
        End Set
    End Property

    Public Property IsPrePulseModeEnabled As Boolean
        Get
            Return _IsPrePulseModeEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsPrePulseModeEnabled = value
        End Set
    End Property

    Protected _measurementWrapper As MeasurementWrapper

    Private _exceptionOccurredHandler As Action(Of Exception)

    Private _blockCountRefine As Integer

    Private _blockCountMeasurement As Integer

    Public Sub Start()
        ' Twelve rows by ZeroMaxRefineBlocks columns, sized from the value in RawConfiguration
        ' at this moment. ApplyTriggerAndChamberSettings later copies a new value into
        ' ZeroMaxRefineBlocks, but that does not resize this buffer.
        _zeroRefineBuffer = New Double(11, RawConfiguration.DigitizerSettings.ZeroMaxRefineBlocks - 1) {}

        _realTimeValueConverter = New RealtimeMeasurementConverter(RawConfiguration, _MmfDevice)
        _realTimeValueConverter.MultiSensorCorrection = _multiSensorCorrection

        StartMeasurementLoop()
    End Sub


    ''' <summary>
    ''' Signals the measure loop cycle to end.
    ''' </summary>
    Public Sub Cancel()
        _measureLoopThreadCancelSignal = True
    End Sub


    Private Sub StartMeasurementLoop()
        ' Starting at the extremes makes the first cycle set both values. They are reset only
        ' by Start, not per measurement cycle.
        _minLoopCycleTime = [Int64].MaxValue
        _maxLoopCycleTime = [Int64].MinValue

        _measureLoopThreadCancelSignal = False
        _measureLoopThread = New Thread(New ThreadStart(AddressOf MeasureLoopThreadStart))
        _measureLoopThread.Priority = ThreadPriority.Highest
        ' As a background thread it does not keep the process alive.
        _measureLoopThread.IsBackground = True
        _measureLoopThread.SetApartmentState(ApartmentState.STA)
        _measureLoopThread.Name = "AG Loop"

        _measureLoopThread.Start()
    End Sub


    ''' <summary>
    ''' Calls the method loop TryMeasureLoopThreadStart within a try/catch block that catches any exceptions
    ''' and will pass them to a registered unhandled Exception handler.
    ''' </summary>
    Private Sub MeasureLoopThreadStart()
        Try
            TryMeasureLoopThreadStart()

        Catch ex As Exception
            Log.ErrorException("Exception in Thread occurred.", ex)
            If ExceptionOccurredHandler IsNot Nothing Then
                ' BeginInvoke runs the handler on a pool thread, so the loop thread ends
                ' without waiting for it. Any exception ends the thread, because the cycle
                ' loop sits inside this Try.
                ExceptionOccurredHandler.BeginInvoke(ex, Nothing, Nothing)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Start thread loop for acquisition cycles.
    ''' </summary>
    Private Sub TryMeasureLoopThreadStart()
        ' The signal is checked only between cycles and between blocks. A cycle already
        ' running still reaches ExitMeasureLoop, so StopRead is called before the thread ends
        ' on a cancel.
        While Not _measureLoopThreadCancelSignal
            MeasureLoopCycle()
        End While
    End Sub


    ''' <summary>
    ''' Performs one complete loop phase of the measurement state machine. Important: The init phase is also
    ''' entered once a measurement has completed. It must be sure that all necessary state transitions can be
    ''' entered again.
    ''' Throws: MeasurementLoopCanNotStartException
    ''' </summary>
    Private Sub MeasureLoopCycle()
        ' Initialize digitizer state to init.
        DigitizerStateInternal = DigitizerState.Init

        ' Each cycle runs init, block loop and stop in that order. StopRead in ExitMeasureLoop
        ' must follow every successful StartRead.
        InitMeasureLoop()
        Try
            RunMeasureLoop()
        Finally
            ExitMeasureLoop()
        End Try

        If CanRunPostMeasurementSequence() Then
            HandlePostMeasurementSequence()
        End If
    End Sub


    ''' <summary>
    ''' Doing initialization steps: set the current configuration, start the digitizer acquisition and establish the digitizer state.
    ''' Sets all necessary state variables to false or zero.
    ''' 
    ''' The init phase will be entered in every new measurement cycle, at the start of the LoopCycle method.
    ''' After the sequence of data reading and state transitions this method may well be entered once or more
    ''' again before. All the initialization steps regarding the configuration of the digitizer needs to be done
    ''' before leaving the init phase.
    ''' 
    ''' Throws: MeasurementLoopCanNotStartException
    ''' </summary>
    Private Sub InitMeasureLoop()
        ' Init flags first
        _signalLoopErrorOccurred = False
        _signalMeasurementCycleEnd = False
        _signalChamberNotStable = False
        _blockCountRefine = 0
        _blockCountMeasurement = 0

        ' Applied before StartRead so the acquisition starts with the current user settings.
        ApplyTriggerAndChamberSettings()

        ' Init acquisition.
        Dim initResult As Integer

        SyncLock _NativeCallSyncObject
            initResult = NativeMethods.StartRead(_FtdiHandle, _Buffer, _BlockAverages)
        End SyncLock

        ' Any nonzero result throws and ends the loop thread.
        If initResult <> 0 Then
            Throw New MeasurementLoopCanNotStartException()
        End If
    End Sub


    Private Sub ApplyTriggerAndChamberSettings()
        ' Copy back current set of user settings saving the temp values in the SyncObject
        SyncLock _TriggerAndChamberLockObject
            ' Set current sensor settings.
            _RawConfiguration.Thresholds.ClearTriggers()
            ' Triggers are cleared first, so only the current TriggerChannel keeps thresholds
            ' after a channel change.
            _RawConfiguration.Thresholds.StartThreshold(_TriggerSettings.TriggerChannel) = _TriggerSettings.StartThreshold

            _RawConfiguration.DigitizerSettings.ZeroInitialBufferSize = _TriggerSettings.ZeroInitBlockCount
            _RawConfiguration.DigitizerSettings.ZeroMaxRefineBlocks = _TriggerSettings.MaxZeroRefineBlockCount

            ' Triggerables:
            _RawConfiguration.DigitizerSettings.MeasStartThresholdTimeConstant = _TriggerSettings.StartTimeFilterSamples
            _RawConfiguration.DigitizerSettings.MeasStopThresholdTimeConstant = _TriggerSettings.StopTimeFilterSamples
            _RawConfiguration.DigitizerSettings.MeasBlocksInRealTimeUpdate = _TriggerSettings.RealtimeUpdateBlockCount

            ' Settings only set for chamber if present
            If _RawConfiguration.IsSensorPresent(Sensor.IonChamber) Then
                ' Without an ion chamber these two settings keep their previous values.
                _RawConfiguration.DigitizerSettings.MeasChamberAveragesInPeak = _ChamberSettings.AveragesInPeaks
                _RawConfiguration.DigitizerSettings.MeasChamberTimeConstant = _ChamberSettings.RiseTimeMicroSeconds
            End If

            ' Set the pre-defined stop threshold if dynamic stop trigger is enabled.
            If TriggerSettings.IsDynamicStopTriggerEnabled Then
                ' When dynamic stop is off, the relative stop is 1.0 and the stop threshold
                ' equals the start threshold. For example, a start threshold of 0.2 also stops
                ' at 0.2.
                RawConfiguration.Thresholds.RelativeStopThreshold(TriggerSettings.TriggerChannel) = TriggerSettings.RelativeStopThreshold
                _RawConfiguration.Thresholds.StopThreshold(_TriggerSettings.TriggerChannel) = _TriggerSettings.StopThreshold
            Else
                RawConfiguration.Thresholds.RelativeStopThreshold(TriggerSettings.TriggerChannel) = 1.0
                _RawConfiguration.Thresholds.StopThreshold(_TriggerSettings.TriggerChannel) = _TriggerSettings.StartThreshold
            End If
        End SyncLock
    End Sub


    Private Sub RunMeasureLoop()
        ' Compared against Environment.TickCount differences, so the value is in milliseconds.
        ' With BlockInterval 0.05 this gives 60, that is 20% over one block interval. It is
        ' used only to log slow cycles.
        Dim timeout As Integer = CInt(_RawConfiguration.BlockInterval * 1000 * 1.2)

        _blockErrorCode = 0

        _signalMeasurementCycleEnd = False
        _wasFirstMeasureBlockHandled = False

        ' Looping for as long as there are blocks coming. Only called in measurement loop thread..
        While Not _measureLoopThreadCancelSignal
            Dim ticks0 As Long = Environment.TickCount

            ReadNextBlock()

            ' Only exiting loop after a complete state machine transition 
            ' and int transition counter. Reason: Allow the final state
            ' change to happen so the user receives the correct state.
            If MustMeasurementSequenceEnd() Then
                Exit While
            End If
            Thread.Sleep(5)
            Dim ticks1 As Long = Environment.TickCount
            ' Includes the 5 ms sleep, so the measured minimum is never below the sleep time.
            Dim loopCycleTime As Long = ticks1 - ticks0

            ' Minimum and maximum loop cycle times
            If loopCycleTime < _minLoopCycleTime Then
                _minLoopCycleTime = loopCycleTime
            End If

            If loopCycleTime > _maxLoopCycleTime Then
                _maxLoopCycleTime = loopCycleTime
            End If

            If loopCycleTime > timeout Then
                Log.Log(LogLevel.Verbose, "Min/Max measurement loop cycle time: {0} / {1}", _minLoopCycleTime, _maxLoopCycleTime)
                Log.Log(LogLevel.Info, "Block delay of {0}!", loopCycleTime)
            End If
        End While
    End Sub


    Private Function MustMeasurementSequenceEnd() As Boolean
        Return (_signalLoopErrorOccurred Or _signalMeasurementCycleEnd Or _signalChamberNotStable)
    End Function


    Private Sub ReadNextBlock()
        ' The clear below covers all nine elements (New Integer(8)), so no value from the
        ' previous block survives into this one.
        Dim readBlockResult As Integer

        ' Reset run info vector to zero.
        Array.Clear(_runInfo, 0, 9)

        ' Re-applied before every block, so trigger and chamber changes made under
        ' TriggerAndChamberLockObject reach RawConfiguration during a running cycle.
        ApplyTriggerAndChamberSettings()

        ' Raw memorize of the chamber zero value before block read happens.
        _lastChamberZero = ZeroAcc(6)

        ' ZeroAcc(6) was captured just before this call. RefinePhaseCheckForChamberStability
        ' compares it with the value after the call, so the difference is the chamber zero
        ' drift over this one block.
        SyncLock _NativeCallSyncObject
            readBlockResult = NativeMethods.Run(_FtdiHandle, _runInfo)
        End SyncLock

        _blockErrorCode = readBlockResult


        ' If measurement error occurs let the measurement post processor handle this situation.
        If readBlockResult <> 0 Then
            ' Every nonzero code, timeouts (-10) and lost sync (-11) included, ends the block
            ' loop and is thrown or handled after StopRead in HandleMeasurementErrors.
            _signalLoopErrorOccurred = True
            Exit Sub
        End If

        ' Some values from the run info vector need to be extracted here.
        ' number of samples in the block we just pulled in.
        Dim sampleCount As Integer = _runInfo(0)

        ' Amount of blocks between the last digitizer state change.
        Dim blockStateTransitionCount As Integer = _runInfo(3)

        ' The other two block counters to determine which phase we are in.
        _blockCountRefine = _runInfo(4)
        ' These counters are kept in fields, so phase decisions later in this block use this
        ' block's values.
        _blockCountMeasurement = _runInfo(5)

        ' If all channels were fully lost 0
        If _runInfo(6) = 0 Then
            Throw New MeasurementLoopExcessiveGapsException
        End If

        ' Phase is derived from the two counters: both zero means zero init, a refine count
        ' with no measurement count means zero refine, and any nonzero measurement count means
        ' measurement. A negative measurement count still goes to the measurement phase, where
        ' HasMeasurementEnded detects it.
        If _blockCountRefine = 0 And _blockCountMeasurement = 0 Then
            HandleZeroInitPhase()
            Exit Sub
        End If

        If _blockCountMeasurement = 0 Then
            HandleZeroRefinePhase()
            Exit Sub
        End If

        HandleMeasurementPhase()
    End Sub


    Private Sub HandleZeroInitPhase()
        DigitizerStateInternal = DigitizerState.ZeroInit
    End Sub


    Private Sub HandleZeroRefinePhase()
        DigitizerStateInternal = DigitizerState.ZeroRefine

        RefineUpdateZeroRefineBuffer()
        RefinePhaseCheckForExceedingBlocks()
        RefinePhaseCheckForChamberStability()
    End Sub

    Private Sub RefineUpdateZeroRefineBuffer()
        Dim zeroBlockCount As Integer = _runInfo(4)
        ' The refine count is nonzero in this phase. The buffer's column count was set at
        ' Start from ZeroMaxRefineBlocks and is widened here when the count exceeds it.
        If zeroBlockCount > _zeroRefineBuffer.GetLength(1) Then
            ReDim Preserve _zeroRefineBuffer(11, zeroBlockCount - 1)
        End If
        _zeroRefineBuffer(0, zeroBlockCount - 1) = _ZeroAcc(8)
        ' Elapsed zero-refine time at the end of this block, in BlockInterval units. For
        ' example, BlockInterval 0.1 and a refine count of 4 give 0.4, stored in column 3.
        _zeroRefineBuffer(1, zeroBlockCount - 1) = RawConfiguration.BlockInterval * zeroBlockCount
    End Sub

    Private Sub RefinePhaseCheckForExceedingBlocks()
        ' If the zero is needing too many blocks we might want to stop the measurement loop.
        If _runInfo(4) > _RawConfiguration.DigitizerSettings.ZeroMaxRefineBlocks And _RawConfiguration.DigitizerSettings.MeasMaxBlocks = -1 Then
            ' Throws only when MeasMaxBlocks is -1; with any other value the refine count may
            ' exceed ZeroMaxRefineBlocks here.
            Throw New MeasurementLoopExceedingRefineBlocksException()
        End If
    End Sub

    ''' <summary>
    ''' Assuming we just start the measurement and run into a laggy temperature zero instability during zero init
    ''' or the beginning of zero refine, the should be no problem with the multi sensor calibration interpolation curve.
    ''' </summary>
    Private Sub RefinePhaseCheckForChamberStability()
        If RawConfiguration.IsChamberRelevant Then
            If Not ChamberWasStabilized Then
                ' Only the first ZeroDataBlocksInBuffer refine blocks are checked. With
                ' ZeroDataBlocksInBuffer 4, refine blocks 1 to 4 are checked and later blocks
                ' are ignored.
                Dim chamberEarlyZeroRefineBlockCount As Integer = RawConfiguration.DigitizerSettings.ZeroDataBlocksInBuffer + 1
                If _blockCountRefine < chamberEarlyZeroRefineBlockCount Then
                    ' For example, a chamber zero going from 100 to 106 within one block
                    ' (difference 6) requests stabilisation; a move of exactly 5 does not.
                    If Math.Abs(ZeroAcc(6) - _lastChamberZero) > 5 Then
                        ExitLoopForChamberStabilization()
                        ' Leaving early OK.
                    End If
                Else
                    ' We can ignore the condition after refine with a count higher than.
                    ' chamberEarlyZeroRefineBlockCount
                End If
            Else
                ' Chamber is already stable for this session, so let's ignore chamber stabilization again.
            End If
        Else
            ' Chamber not relevant, don't even dream of chamber stability.
        End If
    End Sub


    Private Sub ExitLoopForChamberStabilization()
        ' Sum it up, make sure we are exiting the loop. (No more processing in thread loop!!!)
        Cancel()
        ' Cancel sets the thread-wide signal, so after this block the whole acquisition thread
        ' ends, not just this cycle. ExitMeasureLoop and the post-measurement sequence of this
        ' cycle still run first. The handler is invoked on the loop thread.
        _NotifyOfChamberStabilizationRequestHandler.Invoke()
    End Sub


    ''' <summary>
    ''' Allow a derived class to overwrite this method and for using alternative measurement approaches. 
    ''' </summary>
    Protected Overridable Sub HandleMeasurementPhase()
        If IsFirstEntryIntoMeasurementPhase() Then
            ' Create new measurement interal and via event, if we have no real time data ready for update.
            CreateNewMeasurementAndNotify()
        End If

        If IsRealtimeUpdateAvailable() Then
            ' The measurement result will be updated internally and then outside cyclically.
            UpdateRealTimeOutput()
        End If

        ' This state will be entered with every entry into the measurement phase.
        DigitizerStateInternal = DigitizerState.RadiationMeasurement

        ' True measurement state as of measurement, but not buffered
        _measurementWrapper.SetMeasurementState(Measurement.MeasurementState.Measurement)

        ' RadiationMeasurement and the wrapper state are set on every measurement block, after
        ' the first-entry notification and any real-time update.
        If HasMeasurementEnded() Then
            ' Terminate measure loop on end of measurement.
            EndMeasurementCycle()
        End If
    End Sub


    Protected Function IsFirstEntryIntoMeasurementPhase() As Boolean
        ' The flag is reset at the start of each RunMeasureLoop, so each cycle creates at most
        ' one new measurement.
        If _wasFirstMeasureBlockHandled Then
            Return False
        Else
            _wasFirstMeasureBlockHandled = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' Not sure, but right now I take a real time result to be ready
    ''' when the counter for getting that result was incremented.
    ''' </summary>
    Protected Function IsRealtimeUpdateAvailable() As Boolean
        ' Element 0 of RealTimeOutputs is read as the update indicator; only values above zero
        ' trigger a conversion.
        Return RealTimeOutputs(0) > 0
    End Function


    Protected Sub UpdateRealTimeOutput()
        ' The conversion writes into CurrentMeasurement, which CreateNewMeasurementAndNotify
        ' must have set in this or an earlier cycle.
        _realTimeValueConverter.Convert(RealTimeOutputs, SensorStates.Pulses, CurrentMeasurement)

        ' Updates not very often but we are interested in these new real time outputs.
        MeasurementStateInternal = MeasurementState.Updated
    End Sub


    Protected Sub CreateNewMeasurementAndNotify()
        Dim newMeasurement As New SingleMeasurement()

        _measurementWrapper = New MeasurementWrapper(newMeasurement, MmfDevice)
        _measurementWrapper.SetMeasurementState(Measurement.MeasurementState.Initializing)
        _measurementWrapper.SetMeasurementHealth(Measurement.MeasurementHealth.Ok)
        CurrentMeasurement = newMeasurement

        ' Add initial items asynchronously, because it is not guaranteed that the Digitizer is fast enough when started.
        AddInitialMeasurementItemsAsync()

        NotifyOfNewMeasurementAndState()
    End Sub


    Private Sub AddInitialMeasurementItemsAsync()
        ' The returned Task is not awaited. It runs on a pool thread alongside the block loop,
        ' and AddInitialMeasurementItems catches all exceptions itself.
        Task.Factory.StartNew(AddressOf AddInitialMeasurementItems)
    End Sub


    Private Sub AddInitialMeasurementItems()
        Try
            ' This is the time the task runs, which can be later than the first measurement
            ' block.
            Dim time As DateTime = DateTime.Now
            _measurementWrapper.SetMeasurementState(Measurement.MeasurementState.Starting)
            ' The start time is written to the monitoring wrapper, not to _measurementWrapper.
            MonitoringWrapper.SetMeasurementResult(ItemTypes.StartTime, Sensors.Digitizer, time)
            AddMonitoringItems()
            AddMultisensorCalibrationInfo()
            AddTriggerSettings()
        Catch ex As Exception
            Log.WarnException("Adding initial measurement items failed!", ex)
        End Try
    End Sub

    Private Sub AddMonitoringItems()
        If MonitoringSensors Is Nothing Then
            Log.Warn("Exit: No monitoring!")
            Return
        End If

        If MonitoringSensors.MeasurementItemCollection.Count = 0 Then
            Log.Warn("Exit: No monitoring entries!")
            Return
        End If

        For Each item As MeasurementItem In MonitoringSensors.MeasurementItemCollection
            _measurementWrapper.AddClonedMeasurementItem(item)
        Next
    End Sub


    Private Sub AddMultisensorCalibrationInfo()
        If Not CanCalculateMultisensorResults() Then
            Log.Trace("Exit: sensor not present")
            Return
        End If

        ' Use current calibration from the raw config for correct measure result quality.
        Dim calibration As MultisensorCalibrationAndCorrection = New MultisensorCalibrationAndCorrection(CType(_RawConfiguration.kVCalibration, IKVStackCalibration), _multiSensorCorrection)
        _measurementWrapper.AddMultisensorBaseCalibrationInfo(calibration)
        _measurementWrapper.AddMultisensorBaseCorrectionInfo(calibration)
    End Sub


    Private Sub AddTriggerSettings()
        If _TriggerSettings IsNot Nothing Then
            Dim triggerSensorType As Types.SensorType = TriggerSourceToSensorType.Convert(_TriggerSettings.TriggerSource)
            _measurementWrapper.SetMeasurementResult(ItemTypes.TriggerLevel, Sensors.Digitizer, _TriggerSettings.TriggerLevel.ToString())
            _measurementWrapper.SetMeasurementResult(ItemTypes.TriggerSensor, Sensors.Digitizer, triggerSensorType)
        End If
    End Sub

    ''' <summary>
    ''' Instead of using a event and this matter risky paradigm this might be changed to result polling with a
    ''' internally stated flag interface, making result retrieval a pull instead of push operation.
    ''' 1.) Create a new measurement and NewMeasurement event.
    ''' 2.) Change DigitizerState to RadiationMeasurement and MeasurementState to 'Updated'
    ''' 3.) Notify both events. Inside the thread.
    ''' </summary>
    Private Sub NotifyOfNewMeasurementAndState()
        ' The handler runs on the loop thread before the state becomes New, so it sees the
        ' state from before.
        _NotifyOfNewMeasurementHandler.Invoke()
        MeasurementStateInternal = MeasurementState.New
    End Sub


    Protected Function HasMeasurementEnded() As Boolean
        ' A negative measurement block counter marks the end of the exposure; the value itself
        ' is logged in EndMeasurementCycle.
        Dim res As Boolean = _runInfo(5) < 0
        Return res
    End Function

    Protected Sub EndMeasurementCycle()
        Log.Log(LogLevel.Info, "Measurement ended with {0}.", _runInfo(5))
        _signalMeasurementCycleEnd = True
    End Sub

    Private Sub ExitMeasureLoop()
        Dim stopReadResult As Integer

        SyncLock _NativeCallSyncObject
            ' StopRead runs after every block loop exit, including cancel, error and chamber
            ' stabilisation. A non-negative result is kept as the trigger sample count for
            ' post-processing.
            stopReadResult = NativeMethods.StopRead(_FtdiHandle, _RawConfiguration.DigitizerProtocol.DataTimeOutMS)
        End SyncLock

        If stopReadResult < 0 Then
            Throw New MeasurementLoopConnectionLostException
        Else
            _triggerSampleCount = stopReadResult
        End If
    End Sub

    Private Function CanRunPostMeasurementSequence() As Boolean
        Return Not _signalChamberNotStable
    End Function

    Private Sub HandlePostMeasurementSequence()
        HandleMeasurementErrors()

        ' Post-processing runs only for a measurement left in New or Updated, and only when
        ' the last block's code is 0.
        If IsOpenMeasurementPresent() Then
            If DidMeasurementErrorsOccur() Then
                Log.Warn("No measurement result due to block reading errors.")
            Else
                MeasurementPostProcessing()
            End If
        End If
    End Sub

    Private Function IsOpenMeasurementPresent() As Boolean
        Select Case _measurementState
            Case MeasurementState.Updated, MeasurementState.New
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private Function DidMeasurementErrorsOccur() As Boolean
        Return _blockErrorCode <> 0
    End Function

    Private Sub HandleMeasurementErrors()
        Select Case _blockErrorCode
            ' FTDI handle error => close work thread.
            Case 41
                ' Positive codes 41 and 44 and every unlisted nonzero code end the loop thread
                ' through MeasureLoopThreadStart. Only -8 can be tolerated, and only for a
                ' relevant chamber.
                Throw New MeasurementLoopInvalidUsbHandleException()
            Case -8
                ZeroOutOfRangeError()
            Case -10
                Throw New MeasurementLoopTimeOutException()
            Case -11
                Throw New MeasurementLoopOutOfSyncException()
            Case 44
                Throw New MeasurementLoopConnectionLostException()
            Case 0
                _consecutiveChamberZeroErrorCount = 0
            Case Else
                Throw New MeasurementLoopUnknownErrorCodeException("ErrorCode " & CStr(_blockErrorCode))
        End Select
    End Sub

    Private Sub ZeroOutOfRangeError()
        ' Both operands of And are always evaluated, so BlockAverages(0, 6) is read even when
        ' the chamber is not relevant. BlockAverages needs at least seven columns.
        If IsChamberRelevant() And IsChamberZeroOutOfRange() Then
            ZeroOutOfRangeErrorForChamber()
        Else
            Throw New MeasurementLoopExcessiveZeroErrorsException()
        End If
    End Sub


    Private Function IsChamberRelevant() As Boolean
        Return RawConfiguration.IsChamberRelevant
    End Function


    Private Function IsChamberZeroOutOfRange() As Boolean
        ' Row 0 holds zero values and column 6 is the chamber input, the same index as
        ' ZeroAcc(6).
        Dim chamberZero As Double = _BlockAverages(0, 6)
        Dim chamberUpperNoKvLimit As Boolean = chamberZero > _RawConfiguration.Thresholds.UpperZeroLimitOfBlockAverage(DigitizerInput.Chamber)
        Dim chamberLowerNoKvLimit As Boolean = chamberZero < _RawConfiguration.Thresholds.LowerZeroLimitOfBlockAverage(DigitizerInput.Chamber)
        Return chamberUpperNoKvLimit Or chamberLowerNoKvLimit
    End Function


    Private Sub ZeroOutOfRangeErrorForChamber()
        If IsConsecutiveZeroErrorsExcessive() Then
            Throw New MeasurementLoopExcessiveZeroErrorsException()
        Else
            ' Blocks the loop thread for one second before the next cycle's init, giving the
            ' chamber time to settle. With the count at 0, 1 and 2 the error is tolerated;
            ' once the count reaches 3 the next one throws.
            Thread.Sleep(1000)
            TolerateAnotherZeroErrorForChamber()
        End If
    End Sub


    Private Function IsConsecutiveZeroErrorsExcessive() As Boolean
        Return _consecutiveChamberZeroErrorCount >= MaxToleratedConsecutiveZeroErrors
    End Function


    Private Sub TolerateAnotherZeroErrorForChamber()
        _signalLoopErrorOccurred = False
        ' Setting this flag makes CanRunPostMeasurementSequence skip post-processing.
        ' InitMeasureLoop clears both flags at the start of the next cycle.
        _signalChamberNotStable = True
        _consecutiveChamberZeroErrorCount += 1
    End Sub

    ''' <summary>
    ''' Collect results from the last measurement cycle and calculate the raw or corrected values if possible. Also
    ''' Calculate the measured dose values and spit these results out to the cycle end event.
    ''' </summary>
    Protected Overridable Sub MeasurementPostProcessing()
        ' Waits for any running real-time conversion so post-processing does not work on data
        ' still being converted.
        _realTimeValueConverter.WaitOnConversion()

        ' The raw data is dumped before and after post-processing. Each dump takes a new
        ' counter value, so one exposure gives two consecutive file sets.
        DumpRawMeasurement()
        ResetChamberNotStableCondition()
        RunPostMeasurementProcessor()
        SetMeasurementStateToFinished()
        DumpRawMeasurement()
    End Sub

    Private Sub ResetChamberNotStableCondition()
        _signalChamberNotStable = False
    End Sub


    Private Sub RunPostMeasurementProcessor()
        With New MeasurementPostProcessor
            .MeasurementWrapper = _measurementWrapper
            .MonitoringSensors = MonitoringSensors
            .SensorStates = SensorStates
            .RawConfiguration = RawConfiguration
            .TriggerSettings = TriggerSettings
            .ChamberSettings = ChamberSettings
            .TriggerSampleCount = _triggerSampleCount
            .NativeCallSyncObject = NativeCallSyncObject
            .RunInfo = _runInfo
            .SamplesPerBlock = RawConfiguration.SamplesPerBlock
            .Buffer = Buffer
            .MultiSensorCorrection = _multiSensorCorrection
            .RealtimeOutputs = RealTimeOutputs
            .KVStackCalibration = KVStackCalibration
            .IsPrePulseModeEnabled = IsPrePulseModeEnabled
            .Run()
        End With
    End Sub


    Private Sub SetMeasurementStateToFinished()
        MeasurementStateInternal = MeasurementState.Finished
        _measurementWrapper.SetMeasurementState(Measurement.MeasurementState.Finished)
    End Sub


    Private Sub DumpRawMeasurement()
        Try
            TryDumpRawMeasurement()
        Catch ex As Exception
            Log.WarnException("Raw data dump failed!", ex)
        End Try
    End Sub

    Private Sub TryDumpRawMeasurement()
        If My.Settings.DumpMeasurementRawData Then
            Dim counter As Integer = My.Settings.RawDataMeasurementCounter
            Dim desktopPath As String = My.Computer.FileSystem.SpecialDirectories.Desktop
            Dim dumpDirectoryPath As String = My.Computer.FileSystem.CombinePath(desktopPath, "AG Raw Captures")
            My.Computer.FileSystem.CreateDirectory(dumpDirectoryPath)

            Dim dumpFileName As String = CStr(counter)
            ' The counter is saved before the files are written, so a failed write does not
            ' reuse the number.
            My.Settings.RawDataMeasurementCounter = counter + 1
            My.Settings.Save()

            Dim exposure2XlsParams As New RawExposureToExcelMacroFilesParameters()

            exposure2XlsParams.AgmsStackCalibration = KVStackCalibration
            exposure2XlsParams.BlockAverages = BlockAverages
            exposure2XlsParams.Calibration = RawConfiguration.Calibration
            exposure2XlsParams.DigitizerProtocol = RawConfiguration.DigitizerProtocol
            exposure2XlsParams.DigitizerSettings = RawConfiguration.DigitizerSettings
            exposure2XlsParams.RealtimeResults = RealTimeOutputs
            exposure2XlsParams.RunInfo = _runInfo
            exposure2XlsParams.Samples = Buffer
            exposure2XlsParams.SensorStates = SensorStates
            exposure2XlsParams.ThresholdsAndScaleFactors = RawConfiguration.Thresholds

            Dim rawMacroFiles As New RawExposureToExcelMacroFiles(exposure2XlsParams)
            rawMacroFiles.SaveToFiles(dumpDirectoryPath, dumpFileName)
        End If
    End Sub


    Private Function CanCalculateMultisensorResults() As Boolean
        Return RawConfiguration.IsSensorRelevant(Sensor.kVStack)
    End Function


    Public Sub StopLoop()
        If _measureLoopThread IsNot Nothing AndAlso _measureLoopThread.IsAlive Then
            Log.Trace("Trying to close measurement loop.")
            Cancel()
            Dim waitLoopCount As Integer = 0
            ' Waits at most 40 x 100 ms = 4 s before aborting the thread.
            While _measureLoopThread.IsAlive And waitLoopCount < 40
                Thread.Sleep(100)
                waitLoopCount += 1
            End While

            If _measureLoopThread.IsAlive Then
                Log.Warn("Measure loop was not closed!")
                _measureLoopThread.Abort()
            End If
        End If
    End Sub


    Public Sub ReStart()
        ' This ends the current block loop after the block being read. RunMeasureLoop clears
        ' the flag when it starts, so a call made during init has no effect.
        _signalMeasurementCycleEnd = True
    End Sub


    Public Property ExceptionOccurredHandler As Action(Of Exception)
        Get
            Return _exceptionOccurredHandler
        End Get
        Set(value As Action(Of Exception))
            ' Nothing is rejected, which is why Dispose assigns a no-op action instead.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            _exceptionOccurredHandler = value
        End Set
    End Property

    Public Property DigitizerStateChangeHandler As Action(Of DigitizerState)

    ''' <summary>
    ''' We need to intercept the setter here as we want to pass
    ''' the new value to an outside startup process for cleanup after starting has
    ''' taken place. See DigitizerStateChangeHandler.
    ''' </summary>
    Protected WriteOnly Property DigitizerStateInternal As DigitizerState
        Set(value As DigitizerState)
            ' The handler is invoked without a Nothing check, so DigitizerStateChangeHandler
            ' must be set before Start.
            _DigitizerStateChangeHandler.Invoke(value)
        End Set
    End Property

    Public Property MeasurementStateHandler As Action(Of MeasurementState)

    Private WriteOnly Property MeasurementStateInternal As MeasurementState
        Set(value As MeasurementState)
            ' The handler is called before the field is stored, so during the callback
            ' _measurementState still holds the old value.
            _MeasurementStateHandler.Invoke(value)
            _measurementState = value
        End Set
    End Property

    Public Property NotifyOfNewMeasurementHandler As Action

    Public Property NotifyOfChamberStabilizationRequestHandler As Action


#Region "IDisposable"
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                'remove handlers
                ExceptionOccurredHandler = Sub() Return
                DigitizerStateChangeHandler = Sub() Return
                MeasurementStateHandler = Sub() Return
                NotifyOfNewMeasurementHandler = Sub() Return
                NotifyOfChamberStabilizationRequestHandler = Sub() Return

                ' Only a measurement still Initializing is disposed here; a measurement in any
                ' other state is only dropped.
                If CurrentMeasurement IsNot Nothing AndAlso CurrentMeasurement.MeasurementState = Measurement.MeasurementState.Initializing Then
                    CurrentMeasurement.Dispose()
                End If
                CurrentMeasurement = Nothing
            End If
        End If

        ' Marked disposed on both paths, so a second call does nothing.
        _isDisposed = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
