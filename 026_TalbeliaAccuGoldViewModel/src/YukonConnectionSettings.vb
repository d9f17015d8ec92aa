' Holds the parameters for connecting to a Yukon device over either TCP or a serial port. The
' constructor is private, so instances come from the two factories. ForTcpConnection leaves the
' serial address empty. ForSerialConnection fixes the interface type to USBSerial and leaves the
' endpoint and port scanner as Nothing. All properties stay publicly settable after creation.
Imports System.Net
Imports Talbelia.AccuGold.ViewModel.YukonAdapters

Public Class YukonConnectionSettings
    Public Property InterfaceType As ConnectionInterfaceType

    Public Property AutoQuickStartDecider As IAutoQuickStartDecider

    'null for settings that are used solely for serial connection
    Public Property TcpEndpoint As IPAddress

    'null for settings that are used solely for serial connection
    Public Property TcpPortScanner As IYukonPortScanner

    'empty for settings that are used solely for tcp connection
    Public Property SerialPortAddress As String

    Private Sub New(interfaceType As ConnectionInterfaceType, autoQuickStartDecider As IAutoQuickStartDecider, tcpEndpoint As IPAddress, tcpPortScanner As IYukonPortScanner, serialPortAddress As String)
        Me.InterfaceType = interfaceType
        Me.AutoQuickStartDecider = autoQuickStartDecider
        Me.TcpEndpoint = tcpEndpoint
        Me.TcpPortScanner = tcpPortScanner
        Me.SerialPortAddress = serialPortAddress
    End Sub

    ''' <summary>
    ''' The caller chooses the interface type, and the serial address is set to an empty string.
    ''' </summary>
    Public Shared Function ForTcpConnection(interfaceType As ConnectionInterfaceType, autoQuickStartDecider As IAutoQuickStartDecider, tcpEndpoint As IPAddress, tcpPortScanner As IYukonPortScanner) As YukonConnectionSettings
        Return New YukonConnectionSettings(interfaceType, autoQuickStartDecider, tcpEndpoint, tcpPortScanner, "")
    End Function

    ''' <summary>
    ''' The interface type is not a parameter here and is always USBSerial.
    ''' </summary>
    Public Shared Function ForSerialConnection(serialPortAddress As String, autoQuickStartDecider As IAutoQuickStartDecider) As YukonConnectionSettings
        Return New YukonConnectionSettings(ConnectionInterfaceType.USBSerial, autoQuickStartDecider, Nothing, Nothing, serialPortAddress)
    End Function
End Class
