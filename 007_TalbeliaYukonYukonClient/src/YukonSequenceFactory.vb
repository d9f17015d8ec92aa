' Builds the sequences a Yukon client runs against a device and assembles them into one sequence
' object. The constructor fills each sequence property from one command dictionary keyed by type,
' and some instances serve more than one property. Callers may then replace single properties,
' change the idle wait or switch to full-wave fetching before calling CreateYukonSequence, which
' checks the required members and hands them, the reconnect wait and the sleeper to a
' YukonSequence. Later calls overwrite earlier property assignments, so the order of configuration
' matters.
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Sequences
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class YukonSequenceFactory
    ''' <summary>
    ''' Auto-implemented properties; the constructors write their underscore-prefixed backing fields
    ''' directly, so every property starts filled and can be replaced before CreateYukonSequence is
    ''' called.
    ''' </summary>
    Public Property GetStateSequence() As ICanBeExecutedWithResult(Of IdTupleDictionary)
    Public Property GetCachedMeasurementSequence() As ICanBeExecutedWithResult(Of IdTupleDictionary)
    Public Property GetSettingsSequence() As ICanBeExecutedWithResult(Of YukonSettingsChangedEventArgs)
    Public Property SetSettingsSequence() As ICanBeExecutedWithParameter(Of YukonDataDictionary)
    Public Property SkipZeroStabilizingSequence() As ICanBeExecuted
    Public Property CancelPendingSleepSequence As ICanBeExecuted
    Public Property StartManualRecordingSequence As ICanBeExecuted
    Public Property StopManualRecordingSequence As ICanBeExecuted
    ''' <summary>
    ''' This property and the next two hold the same GetWaveWithProgressSequence instance, so cancel
    ''' and progress act on the instance doing the download; replacing only one of them separates it
    ''' from the other two.
    ''' </summary>
    Public Property GetCachedFullResolutionWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)
    Public Property CancelGetCachedFullResolutionWaveSequence As Contracts.ICanBeCanceled
    Public Property CachedFullResolutionWaveDownloadProgressChangedSequence As IReportProgress
    ''' <summary>
    ''' The -1 initializer is replaced with 500 by the protected constructor, through which every
    ''' constructor chains; a value of -1 would be rejected by CreateYukonSequence.
    ''' </summary>
    Public Property WaitTimeForReconnectAfterException As Integer = -1
    Public Property WaitTimeForIdleOnConnect() As TimeSpan
        Get
            Return _waitTimeForIdleOnConnect
        End Get
        Set(value As TimeSpan)
            _waitTimeForIdleOnConnect = value
            ' Rebuilds OpenConnectionSequence from the stored commands and sleeper, discarding any
            ' OpenConnectionSequence assigned earlier; set this wait first, then replace that
            ' sequence if a custom one is wanted.
            _openConnectionSequence = New OpenConnectionSequence(_commands, _threadSleeper, _waitTimeForIdleOnConnect)
        End Set
    End Property

    Public Property OpenConnectionSequence As ICanBeExecuted
    Public Property CloseConnectionSequence As ICanBeExecuted
    Public Property StartRecordingSequence As ICanBeExecuted
    Public Property StopRecordingSequence As ICanBeExecuted
    Public Property ReanalizeRawDataSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
    Public Property UpdateMeasurementProfileLibrarySequence As ICanBeExecuted
    Public Property FileTransferInitializeSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
    Public Property FileTransferSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
    Public Property FileTransferFinalizeSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
    Public Property FileTransferAbortSequence As ICanBeExecutedWithResult(Of YukonDataDictionary)
    
    ''' <summary>
    ''' Sets the defaults shared by all constructors: 500 ms before reconnecting after an exception
    ''' and 500 ms idle wait on connect.
    ''' </summary>
    Protected Sub New(threadSleeeper As ICanSleep)
        _threadSleeper = threadSleeeper
        WaitTimeForReconnectAfterException = 500
        ' Written to the field rather than the property, so no OpenConnectionSequence is built
        ' here; the public constructor builds it after _commands is set.
        _waitTimeForIdleOnConnect = TimeSpan.FromMilliseconds(500)
    End Sub

    Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        ' Resolves the sleeper through YukonDependencyFactory instead of taking it from the
        ' caller.
        Me.New(commands, YukonDependencyFactory.GetDependency(Of ICanSleep))
    End Sub

    Sub New(commands As Dictionary(Of Type, IExecuteACommand), threadSleeper As ICanSleep)
        Me.New(threadSleeper)
        _commands = commands
        _getStateSequence = New GetStateSequence(commands)

        ' One preview wave instance is shared by the cached-measurement and reanalysis sequences
        ' below.
        Dim previewWaveSequence = New GetPreviewWaveSequence(commands)
        _getCachedMeasurementSequence = New GetFirstCachedMeasurementSequence(commands, previewWaveSequence)
        _getSettingsSequence = New GetSettingsSequence(commands)
        _setSettingsSequence = New SetSettingsSequence(commands)
        _skipZeroStabilizingSequence = New SkipZeroStabilizingSequence(commands)
        Dim waveWithProgressSequence As GetWaveWithProgressSequence = New GetWaveWithProgressSequence(commands)
        _getCachedFullResolutionWaveSequence = waveWithProgressSequence
        _cancelGetCachedFullResolutionWaveSequence = waveWithProgressSequence
        _cachedFullResolutionWaveDownloadProgressChangedSequence = waveWithProgressSequence
        _cancelPendingSleepSequence = New CancelPendingSleepSequence(commands)
        _startManualRecordingSequence = New StartManualRecordingSequence(commands)
        _stopManualRecordingSequence = New StopManualRecordingSequence(commands)
        ' Uses the 500 ms default unless WaitTimeForIdleOnConnect is set later, which rebuilds
        ' this sequence.
        _openConnectionSequence = New OpenConnectionSequence(commands, threadSleeper, _waitTimeForIdleOnConnect)
        _closeConnectionSequence = New CloseConnectionSequence(commands)
        _startRecordingSequence = New StartRecordingSequence(commands)
        _stopRecordingSequence = New StopRecordingSequence(commands)
        _reanalizeRawDataSequence = New ReanalizeRawDataSequence(commands, previewWaveSequence)
        _updateMeasurementProfileLibrarySequence = New UpdateMeasurementProfileLibrarySequence(commands)
        _fileTransferInitializeSequence = New FileTransferInitializeSequence(commands)
        _fileTransferSequence = New FileTransferSequence(commands)
        _fileTransferFinalizeSequence = New FileTransferFinalizeSequence(commands)
        _fileTransferAbortSequence = New FileTransferAbortSequence(commands)
    End Sub

    ''' <summary>
    ''' Swaps preview-wave fetching for full-wave fetching in the cached-measurement and reanalysis
    ''' sequences, replacing whatever those two properties held; returns Me so it can be chained
    ''' after the constructor.
    ''' </summary>
    Public Function WithGetCachedMeasurementSequenceWithFullWaveSequence(commands As Dictionary(Of Type, IExecuteACommand)) As YukonSequenceFactory
        ' Built from the commands argument, not the stored dictionary, and shared by both replaced
        ' sequences.
        Dim getFullWaveSequence = New GetWaveAndSuppressWaveNotFoundSequence(commands)
        _getCachedMeasurementSequence = New GetFirstCachedMeasurementSequence(commands, getFullWaveSequence)
        _reanalizeRawDataSequence = New ReanalizeRawDataSequence(commands, getFullWaveSequence)
        Return Me
    End Function

    Public Function CreateYukonSequence() As IAmAYukonSequence
        ' Checks run in this order, so the first property still Nothing is the one named in the
        ' exception; CachedFullResolutionWaveDownloadProgressChangedSequence and
        ' CloseConnectionSequence are not checked.
        If GetStateSequence Is Nothing Then Throw New ArgumentNullException(NameOf(GetStateSequence))
        If GetCachedMeasurementSequence Is Nothing Then Throw New ArgumentNullException(NameOf(GetCachedMeasurementSequence))
        If GetSettingsSequence Is Nothing Then Throw New ArgumentNullException(NameOf(GetSettingsSequence))
        If SetSettingsSequence Is Nothing Then Throw New ArgumentNullException(NameOf(SetSettingsSequence))
        If SkipZeroStabilizingSequence Is Nothing Then Throw New ArgumentNullException(NameOf(SkipZeroStabilizingSequence))
        If GetCachedFullResolutionWaveSequence Is Nothing Then Throw New ArgumentNullException(NameOf(GetCachedFullResolutionWaveSequence))
        If CancelGetCachedFullResolutionWaveSequence Is Nothing Then Throw New ArgumentNullException(NameOf(CancelGetCachedFullResolutionWaveSequence))
        ' Zero is accepted and negatives are not: 0 passes, -1 throws ArgumentOutOfRangeException.
        If WaitTimeForReconnectAfterException < 0 Then Throw New ArgumentOutOfRangeException(NameOf(WaitTimeForReconnectAfterException))
        If CancelPendingSleepSequence Is Nothing Then Throw New ArgumentNullException(NameOf(CancelPendingSleepSequence))
        If StartManualRecordingSequence Is Nothing Then Throw New ArgumentNullException(NameOf(StartManualRecordingSequence))
        If StopManualRecordingSequence Is Nothing Then Throw New ArgumentNullException(NameOf(StopManualRecordingSequence))
        If OpenConnectionSequence Is Nothing Then Throw New ArgumentNullException(NameOf(OpenConnectionSequence))
        If StartRecordingSequence Is Nothing Then Throw New ArgumentNullException(NameOf(StartRecordingSequence))
        If StopRecordingSequence Is Nothing Then Throw New ArgumentNullException(NameOf(StopRecordingSequence))
        If ReanalizeRawDataSequence Is Nothing Then Throw New ArgumentNullException(NameOf(ReanalizeRawDataSequence))
        If UpdateMeasurementProfileLibrarySequence Is Nothing Then Throw New ArgumentNullException(NameOf(UpdateMeasurementProfileLibrarySequence))
        If FileTransferInitializeSequence Is Nothing Then Throw New ArgumentNullException(NameOf(FileTransferInitializeSequence))
        If FileTransferSequence Is Nothing Then Throw New ArgumentNullException(NameOf(FileTransferSequence))
        If FileTransferFinalizeSequence Is Nothing Then Throw New ArgumentNullException(NameOf(FileTransferFinalizeSequence))
        If FileTransferAbortSequence Is Nothing Then Throw New ArgumentNullException(NameOf(FileTransferAbortSequence))
        
        ' The sequences are passed as they stand now, so property changes made after this call do
        ' not reach the returned object.
        Return New YukonSequence(GetStateSequence, GetCachedMeasurementSequence, GetSettingsSequence, SetSettingsSequence, SkipZeroStabilizingSequence,
                                 CancelPendingSleepSequence, GetCachedFullResolutionWaveSequence, CancelGetCachedFullResolutionWaveSequence,
                                 CachedFullResolutionWaveDownloadProgressChangedSequence,
                                 StartManualRecordingSequence, StopManualRecordingSequence, StartRecordingSequence, StopRecordingSequence, ReanalizeRawDataSequence,
                                 UpdateMeasurementProfileLibrarySequence, FileTransferInitializeSequence, FileTransferSequence, FileTransferFinalizeSequence, FileTransferAbortSequence,
                                 WaitTimeForReconnectAfterException, _threadSleeper)
    End Function

    Public Function CreateYukonLoopSequence() As IAmAYukonSequence
        ' Each call builds and checks a new YukonSequence and wraps it with the same sleeper, so
        ' the loop and the inner sequence wait through one ICanSleep.
        Return New LoopSequence(CreateYukonSequence(), _threadSleeper)
    End Function

    ''' <summary>
    ''' Backing store for WaitTimeForIdleOnConnect, read when OpenConnectionSequence is built.
    ''' </summary>
    Private _waitTimeForIdleOnConnect As TimeSpan
    ''' <summary>
    ''' Passed to OpenConnectionSequence, YukonSequence and LoopSequence.
    ''' </summary>
    Private ReadOnly _threadSleeper As ICanSleep
    ''' <summary>
    ''' Kept so WaitTimeForIdleOnConnect can rebuild OpenConnectionSequence after construction.
    ''' </summary>
    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
End Class
