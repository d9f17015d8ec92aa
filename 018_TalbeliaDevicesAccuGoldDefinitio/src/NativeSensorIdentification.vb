Imports System.Runtime.InteropServices

''' <summary>
''' Identification of a sensor read from its calibration page: type, description and the day and
''' year of its calibration (CalDate as yyyy-MM-dd text).
''' </summary>
Public Class SimpleNativeSensor
    Public Property Type As String
    Public Property Descriptions As String
    Public Property Year As Integer
    Public Property Day As Integer
    Public Property CalDate As String
End Class

''' <summary>
''' Identification of a chamber or diode: serial, id and the calibration date, lab and report.
''' </summary>
Public Class ExtendedNativeSensor
    Public Property Serial As String
    Public Property Id As String
    Public Property CalDate As String
    Public Property CalLab As String
    Public Property CalReport As String
End Class

''' <summary>
''' Identification of the digitizer: type and serial, firmware version and its calibration.
''' </summary>
Public Class NativeDigitizer
    Public Property TypeAndSerial As String
    Public Property FirmwareVersion As String
    Public Property CalDate As String
    Public Property CalLab As String
    Public Property CalReport As String
End Class

''' <summary>
''' Communication parameters handed to the native digitizer driver (marshaled in field order).
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Public Class DigitizerProtocol
    Public DataTimeOutMS As Integer
End Class

''' <summary>
''' Measurement settings handed to the native digitizer driver (marshaled in field order). Times
''' in the Post fields are in units of 100 µs.
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Public Class DigitizerSettings
    Public ZeroInitialBufferSize As Integer
    Public ZeroDataBlocksInBuffer As Integer
    Public ZeroMaxRefineBlocks As Integer
    Public MeasMaxBlocks As Integer
    Public MeasBlocksInRealTimeUpdate As Integer
    Public MeasStartThresholdTimeConstant As Integer
    Public MeasStopThresholdTimeConstant As Integer
    Public MeasChamberTimeConstant As Integer
    Public MeasChamberAveragesInPeak As Integer
    Public PostDataFile As Integer
    Public PostDisplayStart As Integer
    Public PostSamplesInTriggerWidth As Integer
    Public PostkVIntegrationStart As Integer
    Public PostkVIntegrationStop As Integer
End Class
