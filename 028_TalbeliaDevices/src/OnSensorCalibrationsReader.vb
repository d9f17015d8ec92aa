''' <summary>
''' Reads the calibrations stored on a connected sensor through the native GetFlashCal call and
''' turns each one into a KVStackCalibration. The shared Read returns an empty list unless the raw
''' configuration reports an AGMS Plus connection. Otherwise a private instance runs three steps in
''' a fixed order: parse the digitizer serial, read the header, then read each calibration the
''' header lists. Every device read fills the shared _kvCalibration buffer, which is cleared first.
''' Each entry is therefore copied out before the next read overwrites the buffer.
''' </summary>
Public Class OnSensorCalibrationsReader

	Private ReadOnly _rawConfiguration As DigitizerRawConfiguration
	Private ReadOnly _kvCalibration As KVStackCalibration

	Private ReadOnly _list As New List(Of MultiSensorCalibrationHeader)

	Private Sub New(ByVal ftdiHandle As Integer, ByVal rawConfiguration As DigitizerRawConfiguration, ByVal kvCalibration As KVStackCalibration)
		MyBase.New()

		_rawConfiguration = rawConfiguration
		_kvCalibration = kvCalibration
		_ftdiHandle = ftdiHandle
	End Sub

	Public Shared Function Read(ByVal ftdiHandle As Integer, ByVal rawConfiguration As DigitizerRawConfiguration, ByVal kvCalibration As KVStackCalibration) As IEnumerable(Of MultiSensorCalibrationHeader)
		Dim reader As OnSensorCalibrationsReader

		If Not rawConfiguration.IsAgmsPlusConnected Then
			Return New List(Of MultiSensorCalibrationHeader)
		End If

		reader = New OnSensorCalibrationsReader(ftdiHandle, rawConfiguration, kvCalibration)
		Return reader.Read

	End Function

	''' <summary>
	''' ReadHeader must run before ReadCalibrations because it fills _sensorSerial and
	''' _availableIds. If the header read fails, no ids are added and an empty list comes back
	''' without an error.
	''' </summary>
	Private Function Read() As IEnumerable(Of MultiSensorCalibrationHeader)
		ParseDigitizerSerial()
		ReadHeader()
		ReadCalibrations()

		Return _list
	End Function

	Private Sub ParseDigitizerSerial()
		Dim rawConfig As SensorIdentification

		' The digitizer serial comes from the configuration's own calibration array, not from a
		' device read.
		rawConfig = SensorIdentificationConverter.ConvertFromCalArray(_rawConfiguration.Calibration)
		_digitizerSerial = rawConfig.DigitizerInfo.TypeAndSerial
	End Sub

	Private Sub ReadHeader()
		Dim result As Integer
		Dim commands(2) As Short

		_kvCalibration.Clear()

		' A PostDataFile of zero, unlike the id * 2^24 used per calibration, is set before the
		' header is read.
		_rawConfiguration.DigitizerSettings.PostDataFile = &H0

		commands(0) = 172

		' Set the high byte
		' Note: AGMS Plus has only one group configured
		commands(1) = 2

		' Set the low byte
		commands(2) = 30

		result = NativeMethods.GetFlashCal(_ftdiHandle, commands)

		' Only results 0 and 1 count as success here; any other result silently skips the serial
		' and id parsing.
		If result = 0 Or result = 1 Then
			ConvertSensorSerial()
			ParseAvailableCalibrationIds()
		End If
	End Sub

	Private Sub ConvertSensorSerial()
		Dim serial As Double
		Dim major As Integer
		Dim minor As Integer

		' For example, 1234.0567 gives major 1234 and minor 567, formatted as "1234-0567". CInt
		' rounds, so a fraction that comes out as 566.9999 still becomes 567.
		serial = _kvCalibration.BaseArray(70, 0)
		major = CInt(Math.Floor(serial))
		minor = CInt((serial - major) * 10000)

		_sensorSerial = String.Format("{0}-{1:0000}", major, minor)
	End Sub

	Private Sub ParseAvailableCalibrationIds()
		Dim ids As ULong

		' Bits 1 to 18 of this value mark available ids, and bit 0 is ignored. For example, 6
		' (binary 110) yields ids 1 and 2.
		ids = CULng(_kvCalibration.BaseArray(70, 3))

		For i As Integer = 1 To 18
			Dim id As ULong

			id = CULng(Math.Pow(2, i))

			If (id And ids) = id Then
				_availableIds.Add(i)
			End If
		Next
	End Sub

	Private Sub ReadCalibrations()

		For Each calibrationId As Integer In _availableIds

			ReadCalibrationById(calibrationId)
			ConvertToNewCalibrationEntry(calibrationId)

		Next

	End Sub

	Private Sub ReadCalibrationById(ByVal id As Integer)
		Dim result As Integer
		Dim commands(2) As Short

		' Ids come from ParseAvailableCalibrationIds, so they lie in the range 1 to 18. For
		' example, id 3 sets PostDataFile to 50331648.
		_kvCalibration.Clear()

		' Set the post data file to the specified group id (id * 2^24)
		_rawConfiguration.DigitizerSettings.PostDataFile = CInt(id * 2 ^ 24)

		commands(0) = 172

		' Set the high byte
		' Note: AGMS Plus has only one group configured
		commands(1) = 2

		' Set the low byte
		commands(2) = 30

		result = NativeMethods.GetFlashCal(_ftdiHandle, commands)

		' Unlike the header read, a failed calibration read throws, which aborts the whole Read.
		If result < 0 Or result > 1 Then
			Throw New DigitizerException("Reading calibration from sensor failed!")
		End If
	End Sub

	Private Sub ConvertToNewCalibrationEntry(ByVal id As Integer)
		Dim c As New KVStackCalibration

		SetAnodeFilterModality(id, c)

		c.DigitizerSerial = _digitizerSerial
		c.SensorSerial = _sensorSerial

		' The issue date is taken from row 70 of the calibration just read, not from the header.
		c.IssueDate = ConvertExcelDate()
		c.Guid = Guid.NewGuid

		c.SensorGeneration = SensorGeneration.AgmsDm
		' This copy is needed because the next ReadCalibrationById clears and refills
		' _kvCalibration.
		Array.Copy(_kvCalibration.BaseArray, c.BaseArray, _kvCalibration.BaseArray.Length)
		_list.Add(c)
	End Sub

	''' <summary>
	''' Ids 1 to 10 map to fixed materials. Ids 11 to 18 fall through to Unknown. Cases without
	''' EnableShowCalibration leave it at the new object's default.
	''' </summary>
	Private Sub SetAnodeFilterModality(ByVal id As Integer, ByVal c As KVStackCalibration)
		Select Case id
			Case 1
				c.AnodeMaterial = AnodeFilterMaterial.W
				c.FilterMaterial = AnodeFilterMaterial.Al
				c.Modality = Modality.General
				c.EnableShowCalibration = True
				c.Name = "Diagnostic"
			Case 2
				c.AnodeMaterial = AnodeFilterMaterial.Mo
				c.FilterMaterial = AnodeFilterMaterial.Mo
				c.Modality = Modality.Mammo
				c.Name = String.Empty
			Case 3
				c.AnodeMaterial = AnodeFilterMaterial.Mo
				c.FilterMaterial = AnodeFilterMaterial.Rh
				c.Modality = Modality.Mammo
				c.Name = String.Empty
			Case 4
				c.AnodeMaterial = AnodeFilterMaterial.Mo
				c.FilterMaterial = AnodeFilterMaterial.Mo
				c.Modality = Modality.Mammo
				c.EnableShowCalibration = True
				c.Name = "GE"
			Case 5
				c.AnodeMaterial = AnodeFilterMaterial.Mo
				c.FilterMaterial = AnodeFilterMaterial.Rh
				c.Modality = Modality.Mammo
				c.EnableShowCalibration = True
				c.Name = "GE"
			Case 6
				c.AnodeMaterial = AnodeFilterMaterial.Rh
				c.FilterMaterial = AnodeFilterMaterial.Rh
				c.Modality = Modality.Mammo
				c.EnableShowCalibration = True
				c.Name = "GE"
			Case 7
				c.AnodeMaterial = AnodeFilterMaterial.W
				c.FilterMaterial = AnodeFilterMaterial.Ag
				c.Modality = Modality.Mammo
				c.Name = String.Empty
			Case 8
				c.AnodeMaterial = AnodeFilterMaterial.W
				c.FilterMaterial = AnodeFilterMaterial.Rh
				c.Modality = Modality.Mammo
				c.Name = String.Empty
			Case 9
				c.AnodeMaterial = AnodeFilterMaterial.W
				c.FilterMaterial = AnodeFilterMaterial.Al
				c.Modality = Modality.Mammo
				c.Name = String.Empty
			Case 10
				c.AnodeMaterial = AnodeFilterMaterial.Rh
				c.FilterMaterial = AnodeFilterMaterial.Cu
				c.Modality = Modality.Mammo
				c.EnableShowCalibration = True
				c.Name = "GE"
			Case Else
				c.AnodeMaterial = AnodeFilterMaterial.Unknown
				c.FilterMaterial = AnodeFilterMaterial.Unknown
				c.Modality = Modality.Mammo
				c.EnableShowCalibration = True
				c.Name = "Unknown"
		End Select
	End Sub

	''' <summary>
	''' The value is a spreadsheet day number. For example, n = 36526 gives 1900-01-01 plus 36524
	''' days, which is 2000-01-01. Any conversion error falls back to 2000-01-01.
	''' </summary>
	Private Function ConvertExcelDate() As Date
		Dim n As Integer
		Dim result As Date

		Try
			n = CInt(Math.Floor(_kvCalibration.BaseArray(70, 1)))
			result = New Date(1900, 1, 1).AddDays(n - 2)
		Catch ex As Exception
			result = New Date(2000, 1, 1)
		End Try

		Return result
	End Function

	Private _sensorSerial As String
	Private _digitizerSerial As String
	Private ReadOnly _availableIds As New List(Of Integer)
	Private ReadOnly _ftdiHandle As Integer
End Class
