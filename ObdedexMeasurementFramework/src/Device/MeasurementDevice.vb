Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace Device
    ''' <summary>
    ''' Base of every measuring device: its type, connection, state, error text and the
    ''' measurement it is taking. Derived classes open and close the connection and report state
    ''' changes and renewed measurements through the On... methods, which raise the events.
    ''' </summary>
    Public MustInherit Class MeasurementDevice
        Implements IDisposable

        Private Shared ReadOnly _empty As New EmptyMeasurementDevice()
        Private _connectionIsOpen As Boolean
        Private _isDisposed As Boolean

        Public Event ConnectionStateChanged As EventHandler(Of DeviceConnectionStateChangedEventArgs)
        Public Event DeviceStateChanged As EventHandler(Of DeviceStateChangedEventArgs)
        Public Event CurrentMeasurementRenewed As EventHandler

        Protected Sub New(deviceInformation As DeviceConcreteInformation)
            Me.DeviceInformation = deviceInformation
        End Sub

        ''' <summary>
        ''' The device that stands for no device.
        ''' </summary>
        Public Shared Function Empty() As MeasurementDevice
            Return _empty
        End Function

        Public ReadOnly Property DeviceInformation As DeviceConcreteInformation

        Public ReadOnly Property DeviceType As DeviceType
            Get
                Return DeviceTypeInternal
            End Get
        End Property

        Protected MustOverride Property DeviceTypeInternal As DeviceType

        Public MustOverride ReadOnly Property DeviceState As DeviceState

        Public MustOverride Sub OpenConnection()

        Public MustOverride Sub CloseConnection()

        Public ReadOnly Property ConnectionIsOpen As Boolean
            Get
                Return _connectionIsOpen
            End Get
        End Property

        ''' <summary>
        ''' Records whether the connection is open and raises ConnectionStateChanged.
        ''' </summary>
        Protected Sub SetConnectionState(isOpen As Boolean)
            _connectionIsOpen = isOpen
            RaiseEvent ConnectionStateChanged(Me, New DeviceConnectionStateChangedEventArgs(isOpen))
        End Sub

        ''' <summary>
        ''' The text of the last error; empty when there is none.
        ''' </summary>
        Public ReadOnly Property ErrorText As String = String.Empty

        Protected Sub SetErrorText(text As String)
            _ErrorText = If(text, String.Empty)
        End Sub

        ''' <summary>
        ''' The text describes the exception for the user; the exception itself is not kept.
        ''' </summary>
        Protected Sub SetErrorText(exception As Exception, text As String)
            SetErrorText(text)
        End Sub

        Protected Sub ResetErrorText()
            _ErrorText = String.Empty
        End Sub

        ''' <summary>
        ''' The measurement the device is taking or took last.
        ''' </summary>
        Public Property CurrentMeasurement As SingleMeasurement

        Protected Sub OnDeviceStateChanged(sender As Object, e As DeviceStateChangedEventArgs)
            RaiseEvent DeviceStateChanged(sender, e)
        End Sub

        Protected Sub OnCurrentMeasurementRenewed(sender As Object, e As EventArgs)
            RaiseEvent CurrentMeasurementRenewed(sender, e)
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _isDisposed Then Return
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>
    ''' Stands for no device: it has the empty device type, is never connected and ignores
    ''' requests to connect.
    ''' </summary>
    Public Class EmptyMeasurementDevice
        Inherits MeasurementDevice

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Protected Overrides Property DeviceTypeInternal As DeviceType = StandardDeviceTypes.Empty

        Public Overrides ReadOnly Property DeviceState As DeviceState
            Get
                Return DeviceState.NotConnected
            End Get
        End Property

        Public Overrides Sub OpenConnection()
        End Sub

        Public Overrides Sub CloseConnection()
        End Sub
    End Class

    ''' <summary>
    ''' The device of made-up measurements: it has a device's information but no connection.
    ''' </summary>
    Public Class DummyMeasurementDevice
        Inherits MeasurementDevice

        Public Sub New(deviceInformation As DeviceConcreteInformation)
            MyBase.New(deviceInformation)
        End Sub

        Protected Overrides Property DeviceTypeInternal As DeviceType = StandardDeviceTypes.Empty

        Public Overrides ReadOnly Property DeviceState As DeviceState
            Get
                Return DeviceState.NotConnected
            End Get
        End Property

        Public Overrides Sub OpenConnection()
        End Sub

        Public Overrides Sub CloseConnection()
        End Sub
    End Class
End Namespace
