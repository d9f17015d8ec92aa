' Holds the process-wide tracker and opt-out checker in shared properties, so every instance reads
' and writes the same values. The tracker starts as a NullTracker, and the checker reads both the
' registry and the persisted settings.
Imports Obdedex.BuildingBlocks.Tracking.Contract

Public Class TrackRegulator
    Implements IControlTheTracker

    ''' <summary>
    ''' Shared initializers run in declaration order, so Settings exists before
    ''' CurrentSystemOptOutChecker is built from it.
    ''' </summary>
    Private Shared Property Settings As New SettingsWrapper(New NativeSettings)

    Public Shared ReadOnly Property CurrentTracker As ITrackUsage = New NullTracker()
    Public Shared ReadOnly Property CurrentSystemOptOutChecker As IHandleTheOptOut = New OptOutChecker(New RegistryWrapper, Settings)

    Public Property Current As ITrackUsage Implements IControlTheTracker.Current
        Get
            Return CurrentTracker
        End Get
        Set
            ' Assigning the backing field of a shared ReadOnly auto-property changes the tracker
            ' seen by all instances.
            _CurrentTracker = Value
        End Set
    End Property

    Public Property OptOutChecker As IHandleTheOptOut Implements IControlTheTracker.OptOutChecker
        Get
            Return CurrentSystemOptOutChecker
        End Get
        Set(value As IHandleTheOptOut)
            _CurrentSystemOptOutChecker = value
        End Set
    End Property

    ''' <inheritdoc cref="TrackRegulator"/>
    Friend Sub New(optOutChecker As IHandleTheOptOut, settings As SettingsWrapper)
        ' Both fields are shared, so constructing any instance replaces the settings and checker
        ' for every other user of this class.
        _Settings = settings
        _CurrentSystemOptOutChecker = optOutChecker
    End Sub

    Public Sub New()
        Me.New(CurrentSystemOptOutChecker, New SettingsWrapper(New NativeSettings))
    End Sub

    Private _isDisposedValue As Boolean
    Protected Overridable Sub Dispose(disposing As Boolean)
        If _isDisposedValue Then Return
        _isDisposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
