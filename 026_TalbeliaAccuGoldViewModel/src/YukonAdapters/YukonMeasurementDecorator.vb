' Wraps another IRecordMeasurements, re-raising its three events and passing StartRecording and
' StopRecording straight through to it. Before NewExposureStarted and FinishedMeasurement are
' raised again, the connection type label given at construction is added to the results under
' DgConnectionType, unless that key already holds a value.
Imports Talbelia.Yukon.YukonClient.Contracts
' - NOSONAR CA1724 // This is an AdapterPatten. There is no need to rename.
Namespace YukonAdapters
''' <summary>
''' Modify the protocol results before publishing. Mainly used to format data.
''' </summary>
Public Class YukonMeasurementDecorator 'NOSONAR CA1724   ' - NOSONAR CA1724
    Implements IRecordMeasurements
    Implements IDisposable
    ''' <summary>
    ''' Subscribed to in the constructor and unsubscribed in Dispose; it is never replaced.
    ''' </summary>
    Private ReadOnly _parent As IRecordMeasurements
    ''' <summary>
    ''' Fixed for the decorator's lifetime, so every added label names the same connection type.
    ''' </summary>
    Private ReadOnly _currentConnectionType As ConnectionInterfaceType


    Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement

    Public Sub New(ByVal parent As IRecordMeasurements, ByVal currentConnectionType As ConnectionInterfaceType)
        ' Checked before any handler is attached, so a null parent fails before any subscription
        ' is made.
        If parent Is Nothing Then Throw New ArgumentNullException(NameOf(parent))
        _parent = parent
        _currentConnectionType = currentConnectionType
        AddHandler _parent.NewExposureStarted, AddressOf OnNewExposureStarted
        AddHandler _parent.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdated
        AddHandler _parent.FinishedMeasurement, AddressOf OnFinishedMeasurement
    End Sub

    ''' <summary>
    ''' The same event args object is re-raised, so the key is added to the parent's own dictionary
    ''' and an existing value is kept as it is.
    ''' </summary>
    Private Sub OnNewExposureStarted(sender As Object, e As YukonDataEventArgs)
        If Not e.Results.ContainsKey("DgConnectionType") Then
            e.Results.Add("DgConnectionType", _currentConnectionType.GetLabel)
        End If
        RaiseEvent NewExposureStarted(sender, e)
    End Sub

    ''' <summary>
    ''' Real-time values are passed on unchanged.
    ''' </summary>
    Private Sub OnRealTimeValuesUpdated(sender As Object, e As YukonDataEventArgs)
        RaiseEvent RealTimeValuesUpdated(sender, e)
    End Sub

    Private Sub OnFinishedMeasurement(sender As Object, e As YukonDataEventArgs)
        If Not e.Results.ContainsKey("DgConnectionType") Then
            e.Results.Add("DgConnectionType", _currentConnectionType.GetLabel)
        End If
        RaiseEvent FinishedMeasurement(sender, e)
    End Sub

    Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
        _parent.StartRecording()
    End Sub

    Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
        _parent.StopRecording()
    End Sub


#Region "IDisposable Support"
    Private _disposedValue As Boolean ' To detect redundant calls (IDisposable)

    ''' <summary>
    ''' Only the disposing path detaches the handlers, and repeated calls skip the work.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._disposedValue Then
            If disposing Then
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
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
