' Writes one raw exposure as three binary files: a sample data file, a calibration and results
' file, and a constants file. Each file is built in a MemoryStream by a ConvertTo method and then
' copied to disk. All values come from the parameters object passed to the constructor. The layout
' is fixed by loop counts, with zero doubles inserted as padding in some places.
Imports System.Runtime.InteropServices
Imports System.IO

Public Class RawExposureToExcelMacroFiles
    Const RunInfoMeasureBlockCountIndex As Int32 = 5

    Const RunInfoStartTriggerSampleIndex As Int32 = 8

    Const ZeroDouble As Double = 0

    Private ReadOnly _p As RawExposureToExcelMacroFilesParameters

    Public Sub New(ByVal p As RawExposureToExcelMacroFilesParameters)
        _p = p
    End Sub

    ''' <summary>
    ''' File names are built by joining the folder with "AG" and then appending the kind and the id
    ''' directly. For example, folder C:\x and id 7 give C:\x\AGdata7, C:\x\AGkcal7 and C:\x\AGcal7.
    ''' </summary>
    Public Sub SaveToFiles(ByVal folder As String, ByVal exposureId As String)
        Const agStandardFolderName As String = "AG"

        Dim pathPrefix As String = My.Computer.FileSystem.CombinePath(folder, agStandardFolderName)

        Dim agmsStream As MemoryStream = ConvertToAgDataStream()
        WriteStreamToFile(agmsStream, String.Concat(pathPrefix, "data", exposureId))
        agmsStream.Dispose()

        Dim calibrationStream As Stream = ConvertToAgkcalStream()
        WriteStreamToFile(calibrationStream, String.Concat(pathPrefix, "kcal", exposureId))
        calibrationStream.Dispose()

        Dim constantsStream As Stream = ConvertToAgCalStream()
        WriteStreamToFile(constantsStream, String.Concat(pathPrefix, "cal", exposureId))
        constantsStream.Dispose()
    End Sub

    Private Sub WriteStreamToFile(ByVal stream As MemoryStream, ByVal fileName As String)
        ' FileMode.Create replaces any existing file of the same name. WriteTo copies the whole
        ' buffer, whatever the stream position is.
        Using fileStream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            stream.WriteTo(fileStream)
        End Using
    End Sub

    Public Function ConvertToAgDataStream() As MemoryStream
        ' Despite its name, this holds the number of sample rows: the block count multiplied by
        ' 1954.
        Dim numBlocksTotal As Double = GetTotalBlockCount() * 1954

        Dim length As Int64 = numBlocksTotal * 12 * 4
        Dim agDataStream As New MemoryStream(length)
        Dim agDataWriter As New BinaryWriter(agDataStream)

        Dim startIndex As Int32 = _p.RunInfo(RunInfoStartTriggerSampleIndex)

        Dim sampleInterval As Double = DigitizerRawConfiguration.SampleInterval
        For sampleOffset As Int64 = 0 To numBlocksTotal - 1
            ' Time is measured from the start-trigger sample, so samples before the trigger get
            ' negative times. For example, offset 0 with a start index of 100 and an interval of
            ' 0.0001 gives -0.01.
            Dim time As Single = (sampleOffset - startIndex) * sampleInterval
            ' write time
            agDataWriter.Write(time)
            ' Each row holds the time followed by channels 0 to 10, which is 12 values.
            For channel As Int32 = 0 To 10
                agDataWriter.Write(_p.Samples(sampleOffset, channel))
            Next
        Next

        agDataWriter.Flush()

        Return agDataStream
    End Function

    Private Function GetTotalBlockCount() As Int32
        ' The measure block count is taken as an absolute value before the zero blocks are added.
        Return _p.DigitizerSettings.ZeroDataBlocksInBuffer + Math.Abs(_p.RunInfo(RunInfoMeasureBlockCountIndex))
    End Function

    Public Function ConvertToAgkcalStream() As Stream
        Dim agkcalStream As New MemoryStream
        Dim agkcalWriter As New BinaryWriter(agkcalStream)

        WritekVCalibration(agkcalWriter)
        WriteRealTimeResults(agkcalWriter)
        WriteScaleFactors(agkcalWriter)
        WriteBlockAverages(agkcalWriter)
        agkcalWriter.Flush()

        Return agkcalStream
    End Function

    Private Sub WritekVCalibration(ByVal binaryWriter As BinaryWriter)
        If IsAgmsPlusConnected() Then
            WritekVCalibrationLines(71, binaryWriter)
        Else
            WritekVCalibrationLines(56, binaryWriter)
        End If
    End Sub

    ''' <summary>
    ''' Each line holds seven calibration values followed by two zero doubles, which is nine values
    ''' per line.
    ''' </summary>
    Private Sub WritekVCalibrationLines(ByVal lines As Int32, ByVal writer As BinaryWriter)
        For i As Int32 = 0 To lines - 1
            For j As Int32 = 0 To 6
                writer.Write(_p.AgmsStackCalibration.BaseArray(i, j))
            Next

            writer.Write(ZeroDouble)
            writer.Write(ZeroDouble)
        Next
    End Sub

    Private Function IsAgmsPlusConnected() As Boolean
        Dim deviceType As Byte = _p.Calibration(1, 4)
        ' Calibration bytes 5 and 6 of row 1 form a little-endian 16-bit number. For example, 1
        ' and 0 give 1.
        Dim majorVersion As Int32 = _p.Calibration(1, 5) + _p.Calibration(1, 6) * 256

        Return deviceType = 255 And majorVersion = 1
    End Function

    ''' <summary>
    ''' The layout is channels 0 to 6, two zero pads, channels 7 to 13 and two more zero pads, which
    ''' is 18 values in all.
    ''' </summary>
    Private Sub WriteRealTimeResults(ByVal writer As BinaryWriter)
        Dim zeroToSix As Int32 = 6
        For channel As Int32 = 0 To zeroToSix
            writer.Write(_p.RealtimeResults(channel))
        Next

        writer.Write(ZeroDouble)
        writer.Write(ZeroDouble)

        Const sevenToThirteen As Int32 = 13
        For channel As Int32 = 7 To sevenToThirteen
            writer.Write(_p.RealtimeResults(channel))
        Next

        writer.Write(ZeroDouble)
        writer.Write(ZeroDouble)
    End Sub

    Private Sub WriteScaleFactors(ByVal writer As BinaryWriter)
        For input As Int32 = 0 To 8
            ' An input whose relative stop threshold is not positive gets 0 written in place of
            ' its scale factor, so there are always nine entries.
            If _p.ThresholdsAndScaleFactors.RelativeStopThreshold(input) > 0 Then
                writer.Write(_p.ThresholdsAndScaleFactors.ScaleFactor(input))
            Else
                writer.Write(ZeroDouble)
            End If
        Next
    End Sub

    Private Sub WriteBlockAverages(ByVal writer As BinaryWriter)
        ' This uses the same block count as the data file, with nine inputs per block.
        For block As Int32 = 0 To GetTotalBlockCount() - 1
            For input As Int32 = 0 To 8
                writer.Write(_p.BlockAverages(block, input))
            Next
        Next
    End Sub

    Public Function ConvertToAgCalStream() As Stream
        Dim stream As New MemoryStream
        Dim agCalWriter As New BinaryWriter(stream)
        WriteCalibration(agCalWriter)
        WriteDigitizerProtocol(agCalWriter)
        WriteDigitizerSettings(agCalWriter)
        WriteSensorStates(agCalWriter)
        agCalWriter.Flush()
        Return stream
    End Function

    Private Sub WriteCalibration(ByVal writer As BinaryWriter)
        For inputIndex As Int32 = 0 To 8
            ' This writes 65 parameters for each of the nine inputs, 585 values in all.
            For paramIndex As Int32 = 0 To 64
                writer.Write(_p.Calibration(inputIndex, paramIndex))
            Next
        Next
    End Sub


    Private Sub WriteDigitizerProtocol(ByVal writer As BinaryWriter)
        SerializeToWriter(_p.DigitizerProtocol, writer)
    End Sub

    Private Sub WriteDigitizerSettings(ByVal writer As BinaryWriter)
        SerializeToWriter(_p.DigitizerSettings, writer)
    End Sub

    ''' <summary>
    ''' The structure is marshaled into unmanaged memory so that its native byte layout, as given by
    ''' Marshal.SizeOf, is written byte by byte instead of field by field.
    ''' </summary>
    Private Sub SerializeToWriter(Of T)(ByVal struct As T, ByVal writer As BinaryWriter)
        Dim structureSize As Int32 = Marshal.SizeOf(struct)

        Dim structureBytes(structureSize - 1) As Byte
        Dim protocolPtr As IntPtr = Marshal.AllocHGlobal(structureSize)
        Marshal.StructureToPtr(struct, protocolPtr, True)
        Marshal.Copy(protocolPtr, structureBytes, 0, structureSize)
        Marshal.FreeHGlobal(protocolPtr)
        For Each constantsByte As Byte In structureBytes
            writer.Write(constantsByte)
        Next
    End Sub

    Private Sub WriteSensorStates(ByVal writer As BinaryWriter)
        SerializeToWriter(_p.SensorStates, writer)
    End Sub
End Class
