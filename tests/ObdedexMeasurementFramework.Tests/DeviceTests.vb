Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Xunit

''' <summary>
''' Checks that a device derived from MeasurementDevice raises the base class events in the order
''' its steps run. The nested device opens, measures, fails and closes. Each step calls protected
''' base helpers that raise ConnectionStateChanged, DeviceStateChanged or CurrentMeasurementRenewed.
''' The single test writes every event into one shared log and compares the whole sequence at the
''' end, after Dispose. That way it also shows that closing and disposing add nothing beyond the
''' expected entries.
''' </summary>
Public Class DeviceTests

    ''' <summary>
    ''' A device as the device layer derives them: it opens, reports its state and renews its
    ''' measurement through the base.
    ''' </summary>
    Private Class TestDevice
        Inherits MeasurementDevice

        Private _state As DeviceState = DeviceState.NotConnected

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        ''' <summary>
        ''' The device type is fixed per instance by this initializer, so subclasses need no
        ''' constructor code to supply it.
        ''' </summary>
        Protected Overrides Property DeviceTypeInternal As DeviceType = New DeviceType(New Guid("33333333-0000-0000-0000-000000000031"), Nothing)

        Public Overrides ReadOnly Property DeviceState As DeviceState
            Get
                Return _state
            End Get
        End Property

        Public Overrides Sub OpenConnection()
            ' Clears any error text left by an earlier Fail before the device reports itself open
            ' again.
            ResetErrorText()
            ' Runs before the state change, so the log records "open=True" ahead of "state"; the
            ' expected sequence at the end of the test depends on this order.
            SetConnectionState(True)
            _state = DeviceState.Prepared
            OnDeviceStateChanged(Me, New DeviceStateChangedEventArgs(_state))
        End Sub

        Public Overrides Sub CloseConnection()
            SetConnectionState(False)
            _state = DeviceState.NotConnected
            OnDeviceStateChanged(Me, New DeviceStateChangedEventArgs(_state))
        End Sub

        Public Sub Measure()
            CurrentMeasurement = New SingleMeasurement()
            ' Assigning CurrentMeasurement alone is not relied on; the renewal event is raised
            ' explicitly and appears exactly once in the log.
            OnCurrentMeasurementRenewed(Me, EventArgs.Empty)
        End Sub

        Public Sub Fail(ex As Exception)
            ' Stores the given text as ErrorText, which the test reads back as "connection lost".
            SetErrorText(ex, "connection lost")
            _state = DeviceState.ErrorWhileConnected
            OnDeviceStateChanged(Me, New DeviceStateChangedEventArgs(_state))
        End Sub
    End Class

    <Fact>
    Public Sub DeviceBaseRaisesConnectionStateAndMeasurementEvents()
        Dim device As New TestDevice()
        Dim log As New List(Of String)
        ' All three handlers append to the same list, so the final assert checks the relative
        ' order of different event kinds, not only their counts.
        AddHandler device.ConnectionStateChanged, Sub(s, e) log.Add("open=" & e.ConnectionIsOpen)
        Dim states As New List(Of DeviceState)
        AddHandler device.DeviceStateChanged, Sub(s, e)
                                                  log.Add("state")
                                                  states.Add(e.DeviceState)
                                              End Sub
        AddHandler device.CurrentMeasurementRenewed, Sub(s, e) log.Add("measurement")

        device.OpenConnection()
        Assert.True(device.ConnectionIsOpen)
        device.Measure()
        Assert.NotNull(device.CurrentMeasurement)
        device.Fail(New InvalidOperationException())
        Assert.Equal("connection lost", device.ErrorText)
        Assert.Equal(DeviceState.ErrorState, device.DeviceState)
        device.CloseConnection()
        ' Dispose comes after CloseConnection and before the log is compared, so any event raised
        ' by disposing would show up as an extra entry.
        device.Dispose()

        Assert.Equal({"open=True", "state", "measurement", "state", "open=False", "state"}, log.ToArray())
        Assert.Equal(New DeviceState() {DeviceState.OpenInit, DeviceState.Error, DeviceState.Offline}, states.ToArray())
        ' The shared Empty() factory yields a device whose type is StandardDeviceTypes.Empty.
        Assert.Equal(StandardDeviceTypes.Empty, MeasurementDevice.Empty().DeviceType)
    End Sub
End Class
