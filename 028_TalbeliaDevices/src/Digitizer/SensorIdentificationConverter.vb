' Turns a two-dimensional calibration byte table, indexed by page and byte offset, into a
' SensorIdentification describing the digitizer and each attached sensor. ConvertFromCalArray
' builds a private converter holding the table and the result, then Convert runs one step per
' page: 3 for the digitizer, 5 for the ion or DAP chamber, 4 for the dose diode, 2 for the
' auxiliary sensor, 1 for kV and 0 for the clamp. Each sensor step first checks the page's active
' flag. Text fields are read as fixed-width ASCII slices, and packed binary fields are decoded
' into type codes and dates.
Imports System.Globalization
Imports System.Text
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
  Public Class SensorIdentificationConverter

    Private Shared ReadOnly Log As Logger = New Logger("Talbelia.Devices.SensorIdentificationConverter")
    Private _calibration As Byte(,)
    Private _sensorIdentification As SensorIdentification

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The converter is used for one conversion only and is never exposed. An index outside the
    ''' table's bounds makes the read throw IndexOutOfRangeException rather than return a partial
    ''' result.
    ''' </summary>
    Public Shared Function ConvertFromCalArray(calibration As Byte(,)) As SensorIdentification
      Dim converter = New SensorIdentificationConverter() With {._sensorIdentification = New SensorIdentification(), ._calibration = calibration}
      converter.Convert()
      Return converter._sensorIdentification
    End Function

    ''' <summary>
    ''' The steps are independent and each writes its own property of the result. Convert starts
    ''' with a fresh SensorIdentification, so nothing from an earlier object leaks into the result.
    ''' </summary>
    Private Sub Convert()
      _sensorIdentification = New SensorIdentification()
      ConvertDigitizerInfo()
      ConvertIonChamberInfo()
      ConvertDAPChamberInfo()
      ConvertDoseDiodeInfo()
      ConvertAuxSensorInfo()
      ConvertkVInfo()
      ConvertClampInfo()
    End Sub

    Private Sub ConvertDigitizerInfo()
      _sensorIdentification.DigitizerInfo = New NativeDigitizer()
      ' Page 3 stores fixed-width fields back to back: 7 bytes of type/serial from offset 4, 5 of
      ' firmware from 11, 10 of date from 16, 6 of lab from 26 and 6 of report from 32.
      _sensorIdentification.DigitizerInfo.TypeAndSerial = ExtractStringCalibration(3, 4, 7)
      _sensorIdentification.DigitizerInfo.FirmwareVersion = ExtractStringCalibration(3, 11, 5)
      Dim usCalDate = ExtractStringCalibration(3, 16, 10)
      _sensorIdentification.DigitizerInfo.CalDate = ConvertUsToIsoDateString(usCalDate)
      _sensorIdentification.DigitizerInfo.CalLab = ExtractStringCalibration(3, 26, 6)
      _sensorIdentification.DigitizerInfo.CalReport = ExtractStringCalibration(3, 32, 6)
    End Sub

    ''' <summary>
    ''' Parses month/day/year text with en-US rules and rewrites it as year-month-day. Text that
    ''' does not parse is logged and becomes "n.a.", so a bad date never stops the conversion.
    ''' </summary>
    Private Shared Function ConvertUsToIsoDateString(usaDate As String) As String
      Dim result = "n.a."
      Dim culture As CultureInfo = CultureInfo.CreateSpecificCulture("en-US")
      Dim date_ As DateTime = Nothing
      If (DateTime.TryParse(usaDate, culture, DateTimeStyles.None, date_)) Then
        Dim year As Integer = date_.Year
        Dim month As Integer = date_.Month
        Dim day As Integer = date_.Day
        result = String.Format("{0:00}-{1:00}-{2:00}", year, month, day)
      Else
        Log.Log(LogLevel.Warning, "Could not convert '{0}' to an US-Date.", usaDate)
      End If

      Return result
    End Function

    Private Sub ConvertIonChamberInfo()
      ' The ion chamber and the DAP chamber share page 5, and IsDAPChamber decides which one it
      ' is, so at most one of the two properties is filled.
      If (IsSensorActive(5) AndAlso (Not IsDAPChamber())) Then
        _sensorIdentification.IonChamber = ConvertStandardSensor(5)
      End If
    End Sub

    Private Sub ConvertDAPChamberInfo()
      If (IsSensorActive(5) AndAlso IsDAPChamber()) Then
        _sensorIdentification.DAPChamber = ConvertStandardSensor(5)
      End If
    End Sub

    Private Function IsDAPChamber() As Boolean
      ' Any nonzero byte among offsets 13 to 15 of page 5 marks the chamber as DAP; all three zero
      ' means an ion chamber.
      Return _calibration(5, 13) <> 0 OrElse _calibration(5, 14) <> 0 OrElse _calibration(5, 15) <> 0
    End Function

    Private Sub ConvertDoseDiodeInfo()
      If (Not IsSensorActive(4)) Then
        _sensorIdentification.DoseDiode = Nothing
      Else
        _sensorIdentification.DoseDiode = ConvertStandardSensor(4)
      End If
    End Sub

    Private Sub ConvertAuxSensorInfo()
      If (Not IsSensorActive(2)) Then
        _sensorIdentification.LightSensor = Nothing
        _sensorIdentification.DAPCheckPlusSensor = Nothing
      Else
        Dim info = New SimpleNativeSensor()
        Dim type1 As Byte = _calibration(2, 4)
        ' The second type part is a little-endian 16-bit value. For example, bytes 1, &H34 and
        ' &H12 at offsets 4 to 6 give type "01-4660".
        Dim type2 As Integer = _calibration(2, 5) + (_calibration(2, 6) * 256)
        With info
          .Type = Format(type1, "00") & "-" & Format(type2, "0000")
          .Descriptions = ExtractStringCalibration(2, 7, 5)
          ' Offsets 18 and 19 pack year and day into 16 bits: the low 7 bits are the year after
          ' 2000, and the upper 9 bits are the day. For example, bytes &H85 and &H0C give 3205, so
          ' Year is 5 + 2000 = 2005 and Day is 3200 \ 128 = 25.
          Dim uiYearDay = _calibration(2, 18) + (_calibration(2, 19) * 256)
          .Year = (uiYearDay And &H7F) + &H7D0
          .Day = (uiYearDay And &HFF80) \ &H80
          .CalDate = GetIsoDateFromDayAndYear(.Day, .Year)
        End With

        ' Byte 4 selects the target property. Type 1 is the light sensor and type 10 is
        ' DAPCheckPlus; any other value leaves both properties untouched.
        If (_calibration(2, 4) = 1) Then
          _sensorIdentification.LightSensor = info
        ElseIf (_calibration(2, 4) = 10) Then
          _sensorIdentification.DAPCheckPlusSensor = info
        End If
      End If
    End Sub

    Private Sub ConvertkVInfo()
      If (Not IsSensorActive(1)) Then
        _sensorIdentification.KV = Nothing
        Return
      End If

      _sensorIdentification.KV = New SimpleNativeSensor()
      Dim type1 As Byte = _calibration(1, 4)
      Dim type2 As Integer = _calibration(1, 5) + (_calibration(1, 6) * 256)
      With _sensorIdentification.KV
        .Type = Format(type1, "00") & "-" & Format(type2, "0000")
        .Descriptions = ExtractStringCalibration(1, 7, 5)
        Dim uiYearDay = _calibration(1, 18) + (_calibration(1, 19) * 256)
        .Year = (uiYearDay And &H7F) + &H7D0
        .Day = (uiYearDay And &HFF80) \ &H80
        .CalDate = GetIsoDateFromDayAndYear(.Day, .Year)
      End With
    End Sub

    ''' <summary>
    ''' Day counts from January 1st, so day 0 gives January 1st, and a day past the year's end rolls
    ''' into the next year. A failure is logged and gives "n.a.".
    ''' </summary>
    Private Shared Function GetIsoDateFromDayAndYear(day As Long, year As Long) As String
      Dim result = "n.a."
      Try
        Dim date_ As DateTime = New DateTime(CInt(year), 1, 1)
        Dim fromDay As TimeSpan = New TimeSpan(CInt(day), 0, 0, 0, 0)
        date_ += fromDay
        result = String.Format("{0:00}-{1:00}-{2:00}", date_.Year, date_.Month, date_.Day)
      Catch ex As Exception
        Log.Log(LogLevel.Warning, "Could not convert the year '{0}' and day '{1}' to a date.", year, day)
      End Try
      Return result
    End Function

    ''' <summary>
    ''' Pages 4 and 5 share this layout: serial at 16 (7 bytes), id at 23 (16), calibration date at
    ''' 41 (10), lab at 51 (6) and report at 57 (6). The calibration date is kept as raw text, not
    ''' reformatted.
    ''' </summary>
    Private Function ConvertStandardSensor(page As Integer) As ExtendedNativeSensor
      Dim info = New ExtendedNativeSensor() With {
        .Serial = ExtractStringCalibration(page, 16, 7),
        .Id = ExtractStringCalibration(page, 23, 16),
        .CalDate = ExtractStringCalibration(page, 41, 10),
        .CalLab = ExtractStringCalibration(page, 51, 6),
        .CalReport = ExtractStringCalibration(page, 57, 6)
      }
      Return info
    End Function

    Private Function IsSensorActive(page As Integer) As Boolean
      ' A value of 255 at offset 1 marks the page's sensor as absent; any other value counts as
      ' present.
      Return Not (_calibration(page, 1) = 255)
    End Function

    ''' <summary>
    ''' Copies length bytes starting at position and decodes them as ASCII without trimming, so
    ''' padding bytes remain in the string. ASCIIEncoding turns bytes above 127 into '?'.
    ''' </summary>
    Private Function ExtractStringCalibration(page As Integer, position As Integer, length As Integer) As String
      Dim baChars = New Byte((length - 1)) {}
      For i = 0 To (length - 1)
        baChars(i) = _calibration(page, position + i)
      Next

      Dim encoder As New ASCIIEncoding()
      Return encoder.GetString(baChars)
    End Function

    Private Sub ConvertClampInfo()
      ' The clamp reads no calibration bytes beyond the active flag and gets a fixed description.
      ' When the clamp is inactive, the Clamp property is left as it was instead of being set to
      ' Nothing.
      If (IsSensorActive(0)) Then
        _sensorIdentification.Clamp = New SimpleNativeSensor()
        With _sensorIdentification.Clamp
          .Year = 0
          .Day = 0
          .Descriptions = "mA Sensor"
          .Type = "mA"
        End With
      End If
    End Sub
  End Class
End Namespace
