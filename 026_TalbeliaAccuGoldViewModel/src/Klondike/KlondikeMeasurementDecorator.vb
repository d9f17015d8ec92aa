' Wraps another IRecordKlondikeMeasurements and raises its three events again. For new-exposure
' and finished-measurement events, it adds a "DgConnectionType" entry to the results when the
' entry is absent, using the value given at construction. Real-time updates pass through
' unchanged. The parent's events are subscribed in the constructor and released in Dispose, so
' consumers can use the wrapper in place of the parent.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike

    Public Class KlondikeMeasurementDecorator
        Implements IRecordKlondikeMeasurements
        Implements IDisposable

        Private ReadOnly _parent As IRecordKlondikeMeasurements
        ''' <summary>
        ''' Stored as given without a check, so Nothing would be the value written under the key.
        ''' </summary>
        Private ReadOnly _currentConnectionType As String

        Public Sub New(parent As IRecordKlondikeMeasurements, currentConnectionType As String)
            If parent Is Nothing Then
                Throw New ArgumentNullException(NameOf(parent))
            End If

            Me._parent = parent
            _currentConnectionType = currentConnectionType

            AddHandler _parent.NewExposureStarted, AddressOf OnNewExposureStarted
            AddHandler _parent.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdated
            AddHandler _parent.FinishedMeasurement, AddressOf OnFinishedMeasurement
        End Sub

        Private Sub OnNewExposureStarted(sender As Object, e As KlondikeDataEventArgs)
            AddConnectionTypeIfMissing(e)

            ' The original sender, the parent's, is passed on rather than this decorator.
            RaiseEvent NewExposureStarted(sender, e)
        End Sub

        Private Sub OnRealTimeValuesUpdated(sender As Object, e As KlondikeDataEventArgs)
            RaiseEvent RealTimeValuesUpdated(sender, e)
        End Sub

        Private Sub OnFinishedMeasurement(sender As Object, e As KlondikeDataEventArgs)
            AddConnectionTypeIfMissing(e)

            RaiseEvent FinishedMeasurement(sender, e)
        End Sub

        ''' <summary>
        ''' Edits e.Results in place, so any other code holding the same args also sees the added
        ''' key. An existing value is kept and never overwritten.
        ''' </summary>
        Private Sub AddConnectionTypeIfMissing(e As KlondikeDataEventArgs)
            If Not e.Results.ContainsKey("DgConnectionType") Then
                e.Results.Add("DgConnectionType", _currentConnectionType)
            End If
        End Sub

        ''' <summary>
        ''' Each event implements the matching interface event, which is what lets this class stand
        ''' in for the parent.
        ''' </summary>
        Public Event NewExposureStarted As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.NewExposureStarted
        Public Event RealTimeValuesUpdated As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.RealTimeValuesUpdated
        Public Event FinishedMeasurement As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.FinishedMeasurement

        Private _disposedValue As Boolean

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    ' Guarded even though the constructor already rejects a null parent.
                    If Me._parent IsNot Nothing Then
                        RemoveHandler _parent.NewExposureStarted, AddressOf OnNewExposureStarted
                        RemoveHandler _parent.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdated
                        RemoveHandler _parent.FinishedMeasurement, AddressOf OnFinishedMeasurement
                    End If
                End If
            End If

            Me._disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
