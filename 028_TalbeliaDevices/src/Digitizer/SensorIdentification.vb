' Holds identification records for the digitizer and its attached sensors and decides whether that
' combination may be used. Only a digitizer whose type-and-serial string starts with "45" is
' restricted. For that digitizer, the first letter of the calibration report selects the rule,
' together with whether the kV sensor's two-digit type is below 42.
Option Strict On
Option Explicit On
Imports Talbelia.Devices.AccuGold.Definitions


Namespace Digitizer
Public Class SensorIdentification
  Implements ISensorIdentification

  Public Property DigitizerInfo As NativeDigitizer Implements ISensorIdentification.DigitizerInfo

  Public Property DoseDiode As ExtendedNativeSensor Implements ISensorIdentification.DoseDiode

  Public Property IonChamber As ExtendedNativeSensor Implements ISensorIdentification.IonChamber

  Public Property DAPChamber As ExtendedNativeSensor Implements ISensorIdentification.DAPChamber

  Public Property KV As SimpleNativeSensor Implements ISensorIdentification.KV

  Public Property LightSensor As SimpleNativeSensor Implements ISensorIdentification.LightSensor

  Public Property DAPCheckPlusSensor As SimpleNativeSensor Implements ISensorIdentification.DAPCheckPlusSensor

  Public Property Clamp As SimpleNativeSensor Implements ISensorIdentification.Clamp

  Public Function IsDigitizerSensorCombinationAllowed() As Boolean _
    Implements ISensorIdentification.IsDigitizerSensorCombinationAllowed
    ' Every other digitizer is allowed with any sensors.
    If IsRapidGold() Then
      Return IsDigitizerSensorCombinationAllowedForRapidGold()
    Else
      Return True
    End If
  End Function

  Private Function IsRapidGold() As Boolean
    ' Substring throws if TypeAndSerial has fewer than two characters.
    Return DigitizerInfo.TypeAndSerial.Substring(0, 2) = "45"
  End Function

  Private Function IsDigitizerSensorCombinationAllowedForRapidGold() As Boolean
    ' Rules by first letter: D needs a kV sensor whose type is below 42, M needs a kV sensor whose
    ' type is 42 or above, B allows anything, and any other letter is rejected. An empty report
    ' makes First throw.
    Select Case Me.DigitizerInfo.CalReport.ToUpper().First
      Case "D"c
        Return KV IsNot Nothing AndAlso IsAgmsDiagnosticSensor()
      Case "M"c
        Return KV IsNot Nothing AndAlso Not IsAgmsDiagnosticSensor()
      Case "B"c
        Return True
      Case Else
        Return False
    End Select
  End Function

  Private Function IsAgmsDiagnosticSensor() As Boolean
    ' For example, a type starting "41" gives True and one starting "42" gives False. Non-numeric
    ' leading characters make Parse throw.
    Dim kvSensorType As Integer = Int32.Parse(KV.Type.Substring(0, 2))
    Return kvSensorType < 42
  End Function

End Class
End Namespace
