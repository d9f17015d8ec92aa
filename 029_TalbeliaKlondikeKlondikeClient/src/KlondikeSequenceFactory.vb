' Gathers one replaceable property for each operation the Klondike client sequence needs, and the
' public constructor fills them all from one shared command dictionary. Callers may overwrite any
' property before calling CreateKlondikeSequence. That method checks the required properties and
' passes them, together with the reconnect wait time and the sleeper, to a new KlondikeSequence. A
' single GetWaveWithProgressSequence instance fills the fetch, cancel and progress roles.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Sequences
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Public Class KlondikeSequenceFactory

   Public Property GetStateSequence As ICanBeExecutedWithResult(Of IdTupleDictionary)
   Public Property GetCachedMeasurementSequence As ICanBeExecutedWithResult(Of IdTupleDictionary)
   Public Property GetSettingsSequence As ICanBeExecutedWithResult(Of KlondikeSettingsChangedEventArgs)
   Public Property SetSettingsSequence As ICanBeExecutedWithParameter(Of KlondikeDataDictionary)
   Public Property SkipZeroStabilizingSequence As ICanBeExecuted
   Public Property GetCachedFullResolutionWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)
   Public Property CancelGetCachedFullResolutionWaveSequence As Contracts.ICanBeCanceled
   Public Property CachedFullResolutionWaveDownloadProgressChangedSequence As IReportProgress
   ''' <summary>
   ''' The initializer value of -1 makes CreateKlondikeSequence throw unless a constructor or caller
   ''' sets a value of zero or more.
   ''' </summary>
   Public Property WaitTimeForReconnectAfterException As Integer = -1
   Public Property CancelPendingSleepSequence As ICanBeExecuted
   Public Property ManualStartRecordingSequence As ICanBeExecuted
   Public Property ManualStopRecordingSequence As ICanBeExecuted
   Public Property StartSequence As ICanBeExecuted
   Public Property StopSequence As ICanBeExecuted

   Private ReadOnly _threadSleeper As ICanSleep

   ''' <summary>
   ''' This constructor sets only the sleeper and the wait time and leaves every sequence property
   ''' Nothing. Those properties must be assigned before CreateKlondikeSequence, or it throws.
   ''' </summary>
   Protected Sub New(threadSleeeper As ICanSleep)
       _threadSleeper = threadSleeeper
       ' Replaces the -1 initializer, so both constructors produce a valid wait time.
       WaitTimeForReconnectAfterException = 500
   End Sub

   Public Sub New(commands As Dictionary(Of Type, IExecuteACommand), threadSleeper As ICanSleep)
       Me.New(threadSleeper)
       GetStateSequence = New GetStateSequence(commands)

       ' The preview sequence is not exposed as a property. It only feeds
       ' GetFirstCachedMeasurementSequence, which uses it to fetch the waves of the cached
       ' measurement.
       Dim getPreviewWaveSequence = New GetPreviewWaveSequence(commands)
       GetCachedMeasurementSequence = New GetFirstCachedMeasurementSequence(commands, getPreviewWaveSequence)

       GetSettingsSequence = New GetSettingsSequence(commands)

       SetSettingsSequence = New SetSettingsSequence(commands)
       SkipZeroStabilizingSequence = New SkipZeroStabilizingSequence(commands)

       ' One object is assigned to three properties so that cancel and progress reporting act on
       ' the same download that performs the fetch.
       Dim getFullResolutionWaveSequence = New GetWaveWithProgressSequence(commands)
       GetCachedFullResolutionWaveSequence = getFullResolutionWaveSequence
       CancelGetCachedFullResolutionWaveSequence = getFullResolutionWaveSequence
       CachedFullResolutionWaveDownloadProgressChangedSequence = getFullResolutionWaveSequence

       CancelPendingSleepSequence = New CancelPendingSleepSequence(commands)
       ManualStartRecordingSequence = New ManualStartRecordingSequence(commands)
       ManualStopRecordingSequence = New ManualStopRecordingSequence(commands)
       StartSequence = New StartSequence(commands)
       StopSequence = New StopSequence(commands)
   End Sub

   ''' <summary>
   ''' The properties are checked in a fixed order, and the first missing one is named in the
   ''' ArgumentNullException. A negative wait time raises ArgumentOutOfRangeException.
   ''' </summary>
   Public Function CreateKlondikeSequence() As IAmAKlondikeSequence
       If GetStateSequence Is Nothing Then Throw New ArgumentNullException("GetStateSequence")
       If GetCachedMeasurementSequence Is Nothing Then Throw New ArgumentNullException("GetCachedMeasurementSequence")
       If GetSettingsSequence Is Nothing Then Throw New ArgumentNullException("GetSettingsSequence")
       If SetSettingsSequence Is Nothing Then Throw New ArgumentNullException("SetSettingsSequence")
       If SkipZeroStabilizingSequence Is Nothing Then Throw New ArgumentNullException("SkipZeroStabilizingSequence")
       If GetCachedFullResolutionWaveSequence Is Nothing Then Throw New ArgumentNullException("GetCachedFullResolutionWaveSequence")
       If CancelGetCachedFullResolutionWaveSequence Is Nothing Then Throw New ArgumentNullException("CancelGetCachedFullResolutionWaveSequence")
       If WaitTimeForReconnectAfterException < 0 Then Throw New ArgumentOutOfRangeException("WaitTimeForReconnectAfterException")
       If CancelPendingSleepSequence Is Nothing Then Throw New ArgumentNullException("CancelPendingSleepSequence")
       If ManualStartRecordingSequence Is Nothing Then Throw New ArgumentNullException("ManualStartRecordingSequence")
       If ManualStopRecordingSequence Is Nothing Then Throw New ArgumentNullException("ManualStopRecordingSequence")
       If StartSequence Is Nothing Then Throw New ArgumentNullException("StartSequence")

       ' The arguments are positional, so their order must match the KlondikeSequence constructor.
       Return New KlondikeSequence(GetStateSequence, GetCachedMeasurementSequence, GetSettingsSequence, SetSettingsSequence,
                                   SkipZeroStabilizingSequence, CancelPendingSleepSequence,
                                   GetCachedFullResolutionWaveSequence, CancelGetCachedFullResolutionWaveSequence, CachedFullResolutionWaveDownloadProgressChangedSequence,
                                   StartSequence, ManualStartRecordingSequence, ManualStopRecordingSequence, WaitTimeForReconnectAfterException, _threadSleeper)
   End Function

End Class
