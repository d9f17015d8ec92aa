' Reads the calibrations stored on a sensor through the native GetFlashCal call and turns each
' into a new KVStackCalibration. A fresh reader takes the digitizer serial from the raw
' configuration. It then reads a header block that yields the sensor serial and a bitmask of
' calibration ids, and reads each id's block in turn. Every read clears the shared _kvCalibration
' and then consults its BaseArray, so each block's values are copied out before the next read.
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.Exceptions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Namespace Digitizer
Public Class OnSensorCalibrationsReader
    Private Shared ReadOnly Log As New Logger("Talbelia.Devices.OnSensorCalibrationsReader")
    Private ReadOnly _rawConfiguration As DigitizerRawConfiguration
    Private ReadOnly _kvCalibration As KVStackCalibration
    Private ReadOnly _list As New List(Of IMultisensorCalibrationHeaderVersion1)
    Private ReadOnly _ftdiHandle As Integer
    Private ReadOnly _availableIds As New List(Of Integer)
    Private _sensorSerial As String
    Private _digitizerSerial As String

    Private Sub New(ftdiHandle As Integer, rawConfiguration As DigitizerRawConfiguration, kvCalibration As KVStackCalibration)
        _rawConfiguration = rawConfiguration
        _kvCalibration = kvCalibration
        _ftdiHandle = ftdiHandle
    End Sub

    Public Shared Function Read(ftdiHandle As Integer, rawConfiguration As DigitizerRawConfiguration, kvCalibration As KVStackCalibration) As IEnumerable(Of IMultisensorCalibrationHeaderVersion1)
        ' Without that connection, no native reads are attempted and an empty list is returned.
        If rawConfiguration.IsAgmsPlusConnected = False Then
            Return New List(Of IMultisensorCalibrationHeaderVersion1)
        End If
        Dim reader As New OnSensorCalibrationsReader(ftdiHandle, rawConfiguration, kvCalibration)
        Return reader.Read()
    End Function

    Private Function Read() As IEnumerable(Of IMultisensorCalibrationHeaderVersion1)
        ParseDigitizerSerial()
        ReadHeader()
        ReadCalibrations()


        Return _list
    End Function

    Private Sub ParseDigitizerSerial()
        Dim identification = SensorIdentificationConverter.ConvertFromCalArray(_rawConfiguration.Calibration)
        _digitizerSerial = identification.DigitizerInfo.TypeAndSerial
    End Sub


    Private Sub ReadHeader()
        _kvCalibration.Clear()
        ' Offset 0 selects the header. The calibration blocks use multiples of 16 MiB (see
        ' ReadCalibrationById).
        _rawConfiguration.DigitizerSettings.PostDataFile = 0
        Dim cmdArray(2) As Short
        cmdArray(0) = &HAC
        cmdArray(1) = 2
        cmdArray(2) = 30
        Log.Log(LogLevel.Advanced, "AgHost::GetFlashCal::Begin::" & Environment.TickCount)
        Dim status As Integer
        status = NativeMethods.GetFlashCal(_ftdiHandle, cmdArray)
        Log.Log(LogLevel.Advanced, "AgHost::GetFlashCal::End::" & Environment.TickCount)

        ' Statuses 0 and 1 both count as success. On any other status no ids are collected and no
        ' exception is raised, so the result is empty.
        If (status = 0) Or (status = 1) Then
            ConvertSensorSerial()
            ParseAvailableCalibrationIds()
        End If
    End Sub

    Private Sub ConvertSensorSerial()
        ' Row 70, column 0 packs the serial as a number. For example, 1234.0567 splits into 1234
        ' and 0.0567, which scales to 567 and formats as "1234-0567".
        Dim serialDouble = _kvCalibration.BaseArray(70, 0)
        Dim digits = Math.Floor(serialDouble)
        Dim scale = (serialDouble - digits)
        Dim scale4digits = CInt(scale * 10000)
        _sensorSerial = String.Format("{0}-{1:0000}", CInt(digits), scale4digits)
    End Sub


    Private Sub ParseAvailableCalibrationIds()
        ' Bits 1 to 18 of row 70, column 3 mark stored ids, and bit 0 is ignored. For example,
        ' flags 6 (binary 110) give ids 1 and 2.
        Dim flags = CULng(_kvCalibration.BaseArray(70, 3))
        For i As Integer = 1 To 18
            Dim bit = CULng(2 ^ i)
            If (bit And flags) = bit Then

                _availableIds.Add(i)
            End If

        Next
    End Sub

    Private Sub ReadCalibrations()
        For Each id In _availableIds
            ReadCalibrationById(id)
            ConvertToNewCalibrationEntry(id)
        Next
    End Sub

    Private Sub ReadCalibrationById(id As Integer)
        _kvCalibration.Clear()
        ' Each id selects offset id * 16 MiB, so id 2 gives 2 * 16 * 1024 * 1024 = 33554432.
        _rawConfiguration.DigitizerSettings.PostDataFile = id * 2 ^ 4 * 1024 * 1024
        Dim cmdArray(2) As Short
        cmdArray(0) = &HAC
        cmdArray(1) = 2
        cmdArray(2) = 30
        Log.Log(LogLevel.Advanced, "AgHost::GetFlashCal::Begin::" & Environment.TickCount)
        Dim status As Integer
        status = NativeMethods.GetFlashCal(_ftdiHandle, cmdArray)
        Log.Log(LogLevel.Advanced, "AgHost::GetFlashCal::End::" & Environment.TickCount)
        ' A status outside 0..1 aborts the whole read with a DigitizerException, and entries
        ' collected so far are not returned.
        If (status < 0) Or (status > 1) Then
            Throw New DigitizerException("Reading calibration from sensor failed!")
        End If
    End Sub

    Private Sub ConvertToNewCalibrationEntry(id As Integer)
        Dim collectionArrayEntry As New KVStackCalibration
        SetAnodeFilterModality(id, collectionArrayEntry)
        collectionArrayEntry.EnableShowCalibration = True
        collectionArrayEntry.DigitizerSerial = _digitizerSerial
        collectionArrayEntry.SensorSerial = _sensorSerial
        collectionArrayEntry.IssueDate = ConvertExcelDate()
        collectionArrayEntry.SensorGeneration = SensorGeneration.MultiSensorWithCalData
        ' Only entries with a nonzero anode material are kept. The block is copied because
        ' _kvCalibration is cleared before the next id is read.
        If collectionArrayEntry.AnodeMaterial <> 0 Then
            Array.Copy(_kvCalibration.BaseArray, collectionArrayEntry.BaseArray, _kvCalibration.BaseArray.Length)
            _list.Add(collectionArrayEntry)
        End If
    End Sub

    Private Sub SetAnodeFilterModality(id As Integer, c As KVStackCalibration)
        ' Ids 1 to 10 map to fixed anode, filter and modality combinations, and id 1 is the only
        ' biplanar one. Ids 11 to 18 fall to Unknown with the name "Unknown".
        Select Case id
            Case 1 : c.AnodeMaterial = AnodeFilterMaterial.ZrK : c.FilterMaterial = AnodeFilterMaterial.AgK : c.Modality = Modality.Biplanar : c.Name = ""
            Case 2 : c.AnodeMaterial = AnodeFilterMaterial.MoK : c.FilterMaterial = AnodeFilterMaterial.MoK : c.Modality = Modality.Mammo
            Case 3 : c.AnodeMaterial = AnodeFilterMaterial.MoK : c.FilterMaterial = AnodeFilterMaterial.RhK : c.Modality = Modality.Mammo
            Case 4 : c.AnodeMaterial = AnodeFilterMaterial.MoK : c.FilterMaterial = AnodeFilterMaterial.MoK : c.Modality = Modality.Mammo : c.GroupName = "GE DMR"
            Case 5 : c.AnodeMaterial = AnodeFilterMaterial.MoK : c.FilterMaterial = AnodeFilterMaterial.RhK : c.Modality = Modality.Mammo : c.GroupName = "GE DMR"
            Case 6 : c.AnodeMaterial = AnodeFilterMaterial.RhK : c.FilterMaterial = AnodeFilterMaterial.RhK : c.Modality = Modality.Mammo : c.GroupName = "GE DMR"
            Case 7 : c.AnodeMaterial = AnodeFilterMaterial.ZrK : c.FilterMaterial = AnodeFilterMaterial.WK : c.Modality = Modality.Mammo
            Case 8 : c.AnodeMaterial = AnodeFilterMaterial.ZrK : c.FilterMaterial = AnodeFilterMaterial.RhK : c.Modality = Modality.Mammo
            Case 9 : c.AnodeMaterial = AnodeFilterMaterial.ZrK : c.FilterMaterial = AnodeFilterMaterial.AgK : c.Modality = Modality.Mammo
            Case 10 : c.AnodeMaterial = AnodeFilterMaterial.RhK : c.FilterMaterial = AnodeFilterMaterial.W1K06 : c.Modality = Modality.Mammo : c.GroupName = "GE DMR"
            Case Else : c.AnodeMaterial = AnodeFilterMaterial.Unknown : c.FilterMaterial = AnodeFilterMaterial.Unknown : c.Modality = Modality.Mammo : c.Name = "Unknown"
        End Select
    End Sub

    Private Function ConvertExcelDate() As DateTime
        Try
            Dim dateDouble = _kvCalibration.BaseArray(70, 1)
            ' Row 70, column 1 holds a spreadsheet serial day number. Subtracting 2 accounts for
            ' the format counting the base date as day 1 and assuming a leap day in 1900, so
            ' serial 45000 becomes the base date plus 44998 days.
            Dim days = CInt(Math.Floor(dateDouble))
            Return New DateTime(1900, 1, 1).AddDays(days - 2)
        Catch ex As Exception
            Return New DateTime(2000, 1, 1)
        End Try
    End Function
End Class
End Namespace
