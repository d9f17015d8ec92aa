' Decodes a two-dimensional calibration byte array, indexed by page and then by byte offset, into
' a SensorIdentification. ConvertFromCalArray makes a private instance that holds the array and
' calls Convert. Convert fills the digitizer from page 3, then each sensor from its own page. A
' page whose byte 1 is 255 counts as inactive, and that sensor stays Nothing. Strings are
' fixed-width ASCII slices. Dates are either parsed from US-format text or decoded from a packed
' 16-bit code, and any date that cannot be turned into year-month-day text becomes "n.a.".
Imports System.Text

Public Class SensorIdentificationConverter
    
    Private Sub New()

    End Sub
    ''' <summary>
    ''' This is the only way in, since the constructor is private. The array must be large enough
    ''' for every page and offset read below, or indexing throws.
    ''' </summary>
    Public Shared Function ConvertFromCalArray(calibration As Byte(,))As SensorIdentification
        Dim convert  As new SensorIdentificationConverter() With{._sensorIdentification = new SensorIdentification(), ._calibration=calibration}
        convert.Convert()
        Return convert._sensorIdentification
    End Function
           Private _calibration As Byte(,)
    Private _sensorIdentification As SensorIdentification
    Private Sub Convert()
        _sensorIdentification = New SensorIdentification()
        ConvertDigitizerInfo()
        ConvertIonChamberInfo()
        ConvertDoseDiodeInfo()
        ConvertAuxInfo()
        ConvertkVInfo()
        ConvertClampInfo()
    End Sub
    ''' <summary>
    ''' The digitizer fields sit back to back on page 3 from offset 4: widths 7, 5, 10, 6 and 6.
    ''' </summary>
    Private Sub ConvertDigitizerInfo()
        Dim sensor As SensorIdentification = _sensorIdentification
        sensor.DigitizerInfo = New SensorIdentification.Digitizer()
        With sensor.DigitizerInfo
            .TypeAndSerial = ExtractStringCalibration(3, 4, 7)
            .FirmwareVersion = ExtractStringCalibration(3, 11, 5)
            Dim calDateStringAsUSA As String = ExtractStringCalibration(3, 16, 10)
            .CalDate = ConvertUsToIsoDateString(calDateStringAsUSA)
            .CalLab = ExtractStringCalibration(3, 26, 6)
            .CalReport = ExtractStringCalibration(3, 32, 6)
        End With
    End Sub

    ''' <summary>
    ''' Parsing with en-US reads the text as month/day/year. The output is year-month-day with the
    ''' month and day padded to two digits. Any parse failure returns "n.a." instead of throwing.
    ''' </summary>
    Private Function ConvertUsToIsoDateString(usaDate As String) As String
        Dim iso As String = String.Empty
        Try
            Dim ciUSA As System.Globalization.CultureInfo = _
            System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
            Dim dt As DateTime = DateTime.Parse(usaDate, ciUSA)
            Dim year As Integer =  dt.Year
            Dim month As Integer = dt.Month
            Dim day As Integer = dt.Day

            iso = String.Format("{0:00}-{1:00}-{2:00}", year, month, day)
        Catch ex As Exception
            iso = "n.a."
        End Try
        Return iso
    End Function

    Private Sub ConvertIonChamberInfo()
        Dim page = SensorCalibrationPage.IonChamber
        ' An inactive page sets the property to Nothing, so the combination check and other
        ' consumers see that the sensor is absent.
        If Not IsSensorActive(CInt(page)) Then
            _sensorIdentification.IonChamber = Nothing
            Return
        End If
        _sensorIdentification.IonChamber = ConvertStandardSensor(CInt(page))
    End Sub

    Private Sub ConvertDoseDiodeInfo()
        Dim page = SensorCalibrationPage.DoseDiode
        If Not IsSensorActive(CInt(page)) Then
            _sensorIdentification.DoseDiode = Nothing
            Return
        End If
        _sensorIdentification.DoseDiode = ConvertStandardSensor(CInt(page))
    End Sub

    Private Sub ConvertAuxInfo()
        Dim page As SensorCalibrationPage = SensorCalibrationPage.Aux
        If Not IsSensorActive(CInt(page)) Then
            _sensorIdentification.Aux = Nothing
            _sensorIdentification.LightSensor = Nothing
            Return
        End If
        Dim sensor As New SensorIdentification.SimpleSensor
        ' The serial is little-endian over bytes 5 and 6: 0x34 then 0x12 gives 0x1234 = 4660, so
        ' subtype 7 yields Type "07-4660".
        Dim subType As Byte = _calibration(CInt(page), 4)
        Dim serial As Integer = _calibration(CInt(page), 5) + _calibration(CInt(page), 6)*256
        With sensor
            .Type = Format(subType, "00") & "-" & Format(serial, "0000")
            .Descriptions = ExtractStringCalibration(CInt(page), 7, 5)
            ' The low 7 bits of the date code are a year offset from 2000, and the upper 9 bits
            ' are a day count. For example, code 1285 = 10*128 + 5 gives year offset 5 and day 10.
            ' The / is floating division, but the masked value is always a multiple of 128, so the
            ' result is exact.
            Dim dateCode As Integer = _calibration(CInt(page), 18) + _calibration(CInt(page), 19) *256
            .Year = (dateCode And &H7F) + 2000
            .Day = (dateCode And &HFF80)/2 ^ 7
            .CalDate = GetIsoDateFromDayAndYear(.Day, .Year)
        End With
        ' Subtype 1 means a light sensor; any other subtype is stored as Aux. The other property
        ' keeps its default of Nothing.
        If _calibration(CInt(page), 4) = 1 Then
            _sensorIdentification.LightSensor = sensor
        Else
            _sensorIdentification.Aux = sensor
        End If
    End Sub

    Private Sub ConvertkVInfo()
        Dim page As SensorCalibrationPage = SensorCalibrationPage.kV
        If Not IsSensorActive(CInt(page)) Then
            _sensorIdentification.KV = Nothing
            Return
        End If
        Dim sensor As SensorIdentification = _sensorIdentification
        sensor.KV = New SensorIdentification.SimpleSensor()
        Dim subType As Byte = _calibration(CInt(page), 4)
        Dim serial As Integer = _calibration(CInt(page), 5) + _calibration(CInt(page), 6)*256
        With sensor.KV
            .Type = Format(subType, "00") & "-" & Format(serial, "0000")
            .Descriptions = ExtractStringCalibration(CInt(page), 7, 5)
            Dim dateCode As Integer = _calibration(CInt(page), 18) + _calibration(CInt(page), 19) *256
            .Year = (dateCode And &H7F) + 2000
            .Day = (dateCode And &HFF80)/2 ^ 7
            .CalDate = GetIsoDateFromDayAndYear(.Day, .Year)
        End With
    End Sub
           ''' <summary>
           ''' The day count is added to January 1, so day 0 is January 1 and day 10 is January 11.
           ''' A year or sum outside DateTime's range gives "n.a.".
           ''' </summary>
           Private Function GetIsoDateFromDayAndYear (ByVal day As Long, ByVal year As Long) As String
        Dim iso As String = String.Empty
        Try
            Dim dt As New DateTime(CInt(year), 1, 1)
            Dim ts As New TimeSpan(CInt(day), 0, 0, 0, 0)
            dt += ts
            iso = String.Format("{0:00}-{1:00}-{2:00}", dt.Year, dt.Month, dt.Day)
        Catch ex As Exception
            iso = "n.a."
        End Try
        Return iso
    End Function

    ''' <summary>
    ''' Offsets 16 to 62 hold serial, id, calibration date, lab and report. The date text is copied
    ''' as is, not reformatted like the digitizer's date.
    ''' </summary>
    Private Function ConvertStandardSensor(page As Integer) As SensorIdentification.Sensor
        Dim sensor As SensorIdentification.Sensor = New SensorIdentification.Sensor() With{.Serial = ExtractStringCalibration(page, 16, 7), .Id = ExtractStringCalibration(page, 23, 16), .CalDate = ExtractStringCalibration(page, 41, 10), .CalLab = ExtractStringCalibration(page, 51, 6), .CalReport = ExtractStringCalibration(page, 57, 6)}
        Return sensor
    End Function

    Private Function IsSensorActive(page As Integer) As Boolean
        ' Only the value 255 marks a page as inactive; any other value counts as active.
        Return Not (_calibration(page, 1) = 255)
    End Function

    ''' <summary>
    ''' The bytes are copied as they are, so padding bytes become characters in the result.
    ''' ASCIIEncoding turns bytes above 127 into "?".
    ''' </summary>
    Private Function ExtractStringCalibration(pageIndex As Integer, position As Integer, length As Integer) As String
        Dim stringAsBytes = New Byte(length - 1) {}
        For loop1 = 0 To length - 1
            stringAsBytes(loop1) = _calibration(pageIndex, position + loop1)
        Next
        Return New ASCIIEncoding().GetString(stringAsBytes)
    End Function

    ''' <summary>
    ''' The clamp page is only checked for activity. No bytes are decoded, and the fields are filled
    ''' with fixed values.
    ''' </summary>
    Private Sub ConvertClampInfo()
        Dim page As SensorCalibrationPage = SensorCalibrationPage.mA
        If Not IsSensorActive(CInt(page)) Then
            Return
        End If
        _sensorIdentification.Clamp = New SensorIdentification.SimpleSensor()
        With _sensorIdentification.Clamp
            .Year = 0
            .Day = 0
            .Descriptions = "mA Sensor"
            .Type = "mA"
        End With
    End Sub
End Class
