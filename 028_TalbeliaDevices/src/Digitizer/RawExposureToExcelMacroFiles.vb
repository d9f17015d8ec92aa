' Turns one exposure's raw data, supplied by a parameters object, into three binary files in a
' folder: sample data, results with calibration lines, and calibration with settings. Each Convert
' method builds a MemoryStream with a BinaryWriter in a fixed section order and returns it.
' SaveToFiles then writes that stream to disk and disposes it. The total block count, which adds
' the zero blocks from the settings to the run's measure blocks, sets both the number of sample
' rows and the number of block-average rows.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer

    Public Class RawExposureToExcelMacroFiles

        Private ReadOnly _p As RawExposureToExcelMacroFilesParameters

        ' Summary:
        '     Index of # of measure blocks in buffer
        Private Const RunInfoMeasureBlockCountIndex As Integer = 5

        ' Summary: index of start trigger sample
        Private Const RunInfoStartTriggerSampleIndex As Integer = 8

        'Summary zero in double format used in writing binary file tags
        Private Const ZeroDouble As Double = 0

        Public Sub New(p As RawExposureToExcelMacroFilesParameters)
            _p = p
        End Sub

        Public Sub SaveToFiles(folder As String, exposureId As String)
            ' The files are named folder\AGdata<id>, folder\AGkcal<id> and folder\AGcal<id>.
            Dim filePath As String = My.Computer.FileSystem.CombinePath(folder, "AG")


            Dim agData As MemoryStream = ConvertToAgDataStream()
            WriteStreamToFile(agData, filePath & "data" & exposureId)
            agData.Dispose()

            Dim agkcal As Stream = ConvertToAgkcalStream()
            WriteStreamToFile(agkcal, filePath & "kcal" & exposureId)
            agkcal.Dispose()

            Dim agcal As Stream = ConvertToAgCalStream()
            WriteStreamToFile(agcal, filePath & "cal" & exposureId)
            agcal.Dispose()
        End Sub

        Private Shared Sub WriteStreamToFile(stream As MemoryStream,
                                                   fileName As String)
            Using fileStream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                ' WriteTo copies the whole buffer whatever the stream's position, so the returned
                ' streams need no rewinding.
                stream.WriteTo(fileStream)
            End Using
        End Sub

        Public Function ConvertToAgDataStream() As MemoryStream
            ' There are 1954 samples per block. For example, 2 zero blocks plus 3 measure blocks
            ' give 5 blocks and 9770 sample rows.
            Dim totalSampleCount As Double = GetTotalBlockCount() * 1954
            ' This is only a starting capacity for the stream, which grows if the rows turn out
            ' larger.
            Dim agDataByteCount As Long = CLng(totalSampleCount * 12 * 4)
            Dim streamData As New MemoryStream(CInt(agDataByteCount))
            Dim w As New BinaryWriter(streamData)

            ' Elapsed time is measured from the start trigger sample. With index0 = 100, sample 0
            ' gets -100 × dTime and sample 100 gets 0.
            Dim index0 As Integer = _p.RunInfo(RunInfoStartTriggerSampleIndex)
            Dim dTime As Double = DigitizerRawConfiguration.SampleInterval

            For i As Long = 0 To totalSampleCount - 1
                Dim elapsedTime As Single = CSng((i - index0) * dTime)

                w.Write(elapsedTime)
                ' Each row holds one Single time followed by the values of channels 0 to 10.
                For ch As Integer = 0 To 10
                    w.Write(_p.Samples(CInt(i), ch))
                Next
            Next
            w.Flush()
            Return streamData
        End Function

        Private Function GetTotalBlockCount() As Integer
            ' The absolute value is taken, so a negative measure-block count adds its size rather
            ' than reducing the total.
            Return _p.DigitizerSettings.ZeroDataBlocksInBuffer + Math.Abs(_p.RunInfo(RunInfoMeasureBlockCountIndex))
        End Function


        ''' <summary>
        ''' Readers expect these sections in exactly this order, so the calls must not be reordered.
        ''' </summary>
        Public Function ConvertToAgkcalStream() As Stream
            Dim streamKcal As New MemoryStream()
            Dim w As New BinaryWriter(streamKcal)

            WritekVCalibration(w)
            WriteRealTimeResults(w)
            WriteScaleFactors(w)
            WriteBlockAverages(w)
            w.Flush()
            Return streamKcal
        End Function

        Private Sub WritekVCalibration(binaryWriter As BinaryWriter)
            ' Detection of the extended stack picks 71 calibration rows instead of 56.
            If IsAgmsPlusConnected() Then
                WritekVCalibrationLines(71, binaryWriter)
            Else
                WritekVCalibrationLines(56, binaryWriter)
            End If
        End Sub

        Private Sub WritekVCalibrationLines(lines As Integer, writer As BinaryWriter)
            For rowIx As Integer = 0 To lines - 1
                ' Each row has seven stack calibration values and two zero doubles, nine values in
                ' all.
                For i As Integer = 0 To 6
                    writer.Write(_p.AgmsStackCalibration.BaseArray(rowIx, i))
                Next
                'kVA
                writer.Write(ZeroDouble)
                'mAsA
                writer.Write(ZeroDouble)
            Next
        End Sub
        Private Function IsAgmsPlusConnected() As Boolean
            ' Row 1 of the calibration bytes is checked: byte 4 must be &HFF, and bytes 5 and 6,
            ' read low byte first, must form the integer 1.
            Dim [CByte] As Byte = _p.Calibration(1, 4)
            Dim CInteg As Integer = _p.Calibration(1, 5) + _p.Calibration(1, 6) * 256
            Return ([CByte] = &HFF) And (CInteg = 1)
        End Function

        Private Sub WriteRealTimeResults(writer As BinaryWriter)
            ' Results 0–6 and then 7–13 are each followed by two zero doubles, giving two groups
            ' of nine.
            For i As Integer = 0 To 6
                writer.Write(_p.RealtimeResults(i))
            Next
            'mAsQ
            writer.Write(ZeroDouble)
            'kVA
            writer.Write(ZeroDouble)
            For i As Integer = 7 To 13
                writer.Write(_p.RealtimeResults(i))
            Next
            'mAsQ
            writer.Write(ZeroDouble)
            'kVA
            writer.Write(ZeroDouble)
        End Sub

        Private Sub WriteScaleFactors(writer As BinaryWriter)
            For ch As Integer = 0 To 8
                ' All nine channels are always written, and a channel without a positive stop
                ' threshold gets zero instead of its scale factor.
                If _p.ThresholdsAndScaleFactors.RelativeStopThreshold(CType(ch, DigitizerInput)) > 0 Then
                    writer.Write(_p.ThresholdsAndScaleFactors.ScaleFactor(CType(ch, DigitizerInput)))
                Else
                    writer.Write(ZeroDouble)
                End If
            Next
        End Sub

        Private Sub WriteBlockAverages(writer As BinaryWriter)
            ' There is one row per block, using the same block count as the sample data, with nine
            ' values per row.
            For rowIx As Integer = 0 To GetTotalBlockCount() - 1
                For i As Integer = 0 To 8
                    writer.Write(_p.BlockAverages(rowIx, i))
                Next
            Next
        End Sub

        Public Function ConvertToAgCalStream() As Stream

            Dim streamCal As New MemoryStream()

            Dim w As New BinaryWriter(streamCal)
            WriteCalibration(w)
            WriteDigitizerProtocol(w)
            WriteDigitizerSettings(w)
            WriteSensorStates(w)
            w.Flush()
            Return streamCal

        End Function

        Private Sub WriteCalibration(writer As BinaryWriter)
            ' This writes 9 × 65 = 585 calibration bytes, one row at a time.
            For i As Integer = 0 To 8
                For p As Integer = 0 To 64
                    writer.Write(_p.Calibration(i, p))
                Next
            Next
        End Sub

        Private Sub WriteDigitizerProtocol(writer As BinaryWriter)
            SerializeToWriter(_p.DigitizerProtocol, writer)
        End Sub

        Private Sub WriteDigitizerSettings(writer As BinaryWriter)
            SerializeToWriter(_p.DigitizerSettings, writer)
        End Sub
        Private Shared Sub SerializeToWriter(Of T)(struct As T, writer As BinaryWriter)
            ' Marshal.SizeOf gives the unmanaged layout size, so the bytes written follow the
            ' structure's marshaled layout rather than its managed form.
            Dim size As Integer = Marshal.SizeOf(struct)
            Dim buffer(size - 1) As Byte
            Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
            Marshal.StructureToPtr(struct, ptr, True)
            Marshal.Copy(ptr, buffer, 0, size)
            Marshal.FreeHGlobal(ptr)
            For Each b In buffer
                writer.Write(b)
            Next
        End Sub

        Private Sub WriteSensorStates(writer As BinaryWriter)
            SerializeToWriter(_p.SensorStates, writer)
        End Sub

    End Class
End Namespace
