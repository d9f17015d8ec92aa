' Stand-in for the measuring device behind the Yukon protocol (the host reached through the
' native USB bridge, Wi-Fi or the local measurement API): a simulated digitizer that computes
' every reply from the request and its own simple state.

Imports System.Globalization
Imports System.IO
Imports System.IO.Hashing
Imports System.Text
Imports Newtonsoft.Json.Linq

''' <summary>
''' Answers one request payload (" 1 " &amp; request line &amp; " " &amp; CRLF, then an optional JSON
''' body) with a reply payload: " 1 OK" or " 1 ERROR", CRLF, then a JSON body. The digitizer moves
''' Offline -&gt; ZeroInit -&gt; ZeroStabilize -&gt; ZeroRefine (ready) after PUT /measuring/start, one
''' step per GET /system/state, and back to Offline on PUT /measuring/stop. The trigger mode
''' follows the measurement mode the program sets (DgMeasurementMode): in the Manual mode the
''' digitizer waits in ReadyForExternalTrigger, and PUT /measuring/trigger/start and /stop bound an
''' exposure (FreeRunMeasuring); in every other mode a start arms one simulated exposure
''' (RadiationMeasurement for one poll), which runs once the digitizer is ready. Each exposure
''' leaves one measurement in the cache, its waves in the wave cache and its raw recording in a
''' file under YukonTcpServer.RawDataRecordingsDirectory, from which a reanalysis computes its
''' results again. After another calibration is selected (MsCalId) or the profile library is
''' updated, the digitizer reads its calibration (Init) for one poll. Its descriptors name it by
''' ModuleType and ConnectionType, list its versions (the profile library's is the fileVersion of
''' the library.json it last received) and report the Multi sensor as present.
''' </summary>
Friend Class YukonDevice

    Private Const WaveSampleCount As Integer = 1000
    Private Const SamplesPerSecond As Integer = 1000
    Private Const TriggerStartIndex As Integer = 100
    Private Const TriggerStopIndex As Integer = 900
    Private Const ChunkSampleCount As Integer = 400
    Private Const PreviewStep As Integer = 10
    Private Const SecondsFromSleepPendingToSleep As Integer = 60
    Private Const Serial As String = "YUKON-STAND-IN"
    Private Const FirmwareVersion As String = "3.9.0"

    Private Enum Phase
        Offline
        ZeroInit
        ZeroStabilize
        Ready
        Exposing
    End Enum

    Private ReadOnly _lock As New Object
    ''' <summary>The calibrations the program offers for selection, keyed as the device lists them.</summary>
    Private Shared ReadOnly Calibrations As New JObject From {
        {"0", New JObject From {{"MsCalId", "3f1c2a10-0001-4d6e-9a51-000000000001"}, {"MsCalName", "Standard"}, {"MsCalModality", "Diagnostic"}, {"MsCalAnode", "W"}, {"MsCalFilter", "Al"}, {"MsCalSensorType", "diode"}}},
        {"1", New JObject From {{"MsCalId", "3f1c2a10-0002-4d6e-9a51-000000000002"}, {"MsCalName", "28kV"}, {"MsCalModality", "Mammo"}, {"MsCalAnode", "Mo"}, {"MsCalFilter", "Mo"}, {"MsCalSensorType", "diode"}}},
        {"2", New JObject From {{"MsCalId", "3f1c2a10-0003-4d6e-9a51-000000000003"}, {"MsCalName", "120kV"}, {"MsCalModality", "CT"}, {"MsCalAnode", "W"}, {"MsCalFilter", "Cu"}, {"MsCalSensorType", "diode"}}}
    }
    ''' <summary>
    ''' The measuring settings, under the keys the program reads and writes, each starting at one
    ''' of its standard cases: trigger sensor (a sensor key), trigger level, end-of-exposure delay
    ''' (seconds, as a number with a fraction), and the on/off settings.
    ''' </summary>
    Private ReadOnly _settings As New JObject From {
        {"DgMeasurementMode", "Auto"},
        {"DgMeasurementProfileFilePath", "Default.agp"},
        {"DgSamplesPerSecond", SamplesPerSecond},
        {"MsCalId", Calibrations("0")("MsCalId")},
        {"DgTriggerSource", "Ms"},
        {"DgTriggerLevel", "Standard"},
        {"DgEndDelaySeconds", 1.0},
        {"DgIsIcEnabled", False},
        {"DgIsDdEnabled", False},
        {"DgIsMaEnabled", False},
        {"DgIsSlowRiseWaveModeEnabled", False},
        {"DgIsDpOrDlEnabled", False},
        {"DgExtraAl", False},
        {"DgNoPaddle", False}
    }
    Private ReadOnly _measurements As New SortedDictionary(Of Long, JObject)
    Private ReadOnly _waves As New Dictionary(Of Long, Single()())
    Private _phase As Phase = Phase.Offline
    Private _phaseBeforeStop As Phase = Phase.Offline
    Private _exposureArmed As Boolean
    Private _exposureArmedBeforeStop As Boolean
    Private _pausedForWaveDownload As Boolean
    Private _exposurePolls As Integer
    Private _exposureStarted As String
    Private _zeroStabilizingEnds As DateTime
    Private _nextId As Long = 1
    Private _batteryCharge As Integer = 90
    Private _idlePolls As Integer
    Private _sleepPendingSince As DateTime?
    Private _transfer As FileTransfer
    Private _readingCalibration As Boolean
    ''' <summary>The fileVersion of the library.json last received.</summary>
    Private _profileLibraryVersion As String = "1.0"

    Friend Property ModuleType As String = "PC"
    Friend Property ConnectionType As String = "USB"
    Friend Property ZeroStabilizingDuration As TimeSpan = TimeSpan.FromSeconds(10)
    Friend Property IdlePollsUntilSleepPending As Integer = 200

    Private Class FileTransfer
        Public TransferType As String
        Public ExpectedBytes As Long
        Public ReadOnly Files As New Dictionary(Of String, List(Of Byte))
    End Class

    ''' <summary>
    ''' Nothing for DELETE /system/connection, which gets no reply.
    ''' </summary>
    Public Function Answer(payload As String) As String
        Dim text = If(payload.Length >= 3, payload.Substring(3), payload)
        Dim lineEnd = text.IndexOf(vbCrLf, StringComparison.Ordinal)
        Dim requestLine = If(lineEnd < 0, text, text.Substring(0, lineEnd)).Trim()
        Dim bodyText = If(lineEnd < 0, "", text.Substring(lineEnd + 2)).Trim()
        If requestLine = "DELETE /system/connection" Then Return Nothing
        SyncLock _lock
            Try
                Dim body = If(bodyText.StartsWith("{"), JObject.Parse(bodyText), New JObject)
                Return Ok(Handle(requestLine, body))
            Catch ex As DeviceErrorException
                Return [Error](ex.Code, ex.Message)
            Catch ex As Exception
                Return [Error](400, "Malformed request")
            End Try
        End SyncLock
    End Function

    Private Function Handle(requestLine As String, body As JObject) As JObject
        Dim parts = requestLine.Split({" "c}, 2)
        Dim method = parts(0)
        Dim path = If(parts.Length > 1, parts(1), "")
        Dim query = ""
        If path.Contains("?") Then
            query = path.Substring(path.IndexOf("?"c) + 1)
            path = path.Substring(0, path.IndexOf("?"c))
        End If
        Dim segments = path.Trim("/"c).Split("/"c)

        Select Case method & " " & path
            Case "PUT /system/connection", "PUT /system/sensors"
                Return New JObject
            Case "PUT /measuring/profiles/library"
                _readingCalibration = True
                Return New JObject
            Case "PUT /system/time"
                Return New JObject From {{"SysTime", body("SysTime")}}
            Case "GET /system/state"
                Return PollState()
            Case "GET /system/descriptors"
                Return New JObject From {{"Descriptors", New JObject From {
                    {"DgNuggetVersion", "1.0.0"}, {"DgTypeAndSerial", Serial}, {"SysSerial", Serial},
                    {"SysModuleType", ModuleType}, {"SysConnectionType", ConnectionType},
                    {"DgFirmwareVersion", FirmwareVersion}, {"SysFirmwareVersion", FirmwareVersion},
                    {"SysHardwareVersion", "1.0"}, {"SysImageVersion", "1.0.0"}, {"SysMeasurementKernelVersion", "1.0.0"},
                    {"SysProfileLibraryVersion", _profileLibraryVersion},
                    {"MsIsPresent", True}, {"MsSerial", "MS-STAND-IN"}, {"MsDescription", "Multi sensor"},
                    {"DgCanSetEndDelaySeconds", True}, {"MsCalibrations", Calibrations.DeepClone()}}}}
            Case "GET /measuring/settings"
                Return New JObject From {{"Settings", _settings.DeepClone()}}
            Case "PUT /measuring/settings"
                For Each item In body.Properties()
                    If item.Name = "MsCalId" AndAlso Not JToken.DeepEquals(item.Value, _settings("MsCalId")) Then _readingCalibration = True
                    _settings(item.Name) = item.Value
                Next
                Return New JObject
            Case "PUT /measuring/start"
                StartMeasuring()
                Return New JObject
            Case "PUT /measuring/stop"
                StopMeasuring()
                Return New JObject
            Case "PUT /measuring/trigger/start"
                If _phase <> Phase.Ready Then Throw New DeviceErrorException(409, "Digitizer is not ready for an exposure")
                _phase = Phase.Exposing
                _exposurePolls = 0
                _exposureStarted = Now.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
                Return New JObject
            Case "PUT /measuring/trigger/stop"
                If _phase <> Phase.Exposing Then Throw New DeviceErrorException(409, "No exposure is running")
                FinishExposure()
                Return New JObject
            Case "PUT /measuring/reanalyze"
                Dim rawFile = CStr(body("DgRawReplayFilePath"))
                If rawFile Is Nothing OrElse Not File.Exists(rawFile) Then Return New JObject From {{"DigitizerErrorId", "RawDataFileError"}}
                Return New JObject From {{"Results", Analyze(JObject.Parse(File.ReadAllText(rawFile)), rawFile)}}
            Case "DELETE /system/state/zerostabilizing"
                If _phase = Phase.ZeroStabilize Then _phase = Phase.Ready
                Return New JObject
            Case "DELETE /system/state/sleeppending"
                _sleepPendingSince = Nothing
                _idlePolls = 0
                Return New JObject
            Case "GET /cache/measurements/first"
                If _measurements.Count = 0 Then Throw New DeviceErrorException(404, "The measurement cache is empty")
                Return New JObject From {{"Results", _measurements.First().Value.DeepClone()}}
            Case "GET /cache/measurements/last"
                If _measurements.Count = 0 Then Throw New DeviceErrorException(404, "The measurement cache is empty")
                Return New JObject From {{"Results", _measurements.Last().Value.DeepClone()}}
            Case "DELETE /cache"
                _measurements.Clear()
                Return New JObject
            Case "DELETE /cache/waves"
                _waves.Clear()
                Return New JObject
            Case "PUT /file/initialize"
                Return InitializeTransfer(body)
            Case "PUT /file/transfer"
                Return TransferFile(body)
            Case "PUT /file/finalize"
                Return FinalizeTransfer(body)
            Case "PUT /file/abort"
                _transfer = Nothing
                Return New JObject
        End Select

        If segments.Length = 3 AndAlso segments(0) = "cache" Then
            Dim id = Long.Parse(segments(2), CultureInfo.InvariantCulture)
            If method = "GET" AndAlso segments(1) = "measurements" Then
                If Not _measurements.ContainsKey(id) Then Throw New DeviceErrorException(404, "No measurement with this id")
                Return New JObject From {{"Results", _measurements(id).DeepClone()}}
            ElseIf method = "DELETE" AndAlso segments(1) = "measurements" Then
                _measurements.Remove(id)
                Return New JObject
            ElseIf method = "GET" AndAlso segments(1) = "waves" Then
                Return GetWaves(id, query)
            ElseIf method = "DELETE" AndAlso segments(1) = "waves" Then
                _waves.Remove(id)
                Return New JObject
            End If
        End If
        Throw New DeviceErrorException(400, "Unsupported command: " & requestLine)
    End Function

#Region "Digitizer"

    Private Sub StartMeasuring()
        _idlePolls = 0
        If _phase <> Phase.Offline Then Return
        If _pausedForWaveDownload Then
            ' Measuring resumes after a full wave download (stop, GET waves, start) without a new
            ' exposure.
            _phase = _phaseBeforeStop
            _exposureArmed = _exposureArmedBeforeStop
        Else
            _phase = Phase.ZeroInit
            _exposureArmed = Not IsManual()
        End If
        _pausedForWaveDownload = False
    End Sub

    Private Sub StopMeasuring()
        _phaseBeforeStop = If(_phase = Phase.Exposing, Phase.Ready, _phase)
        _exposureArmedBeforeStop = _exposureArmed
        _pausedForWaveDownload = False
        _phase = Phase.Offline
        _exposureArmed = False
    End Sub

    ''' <summary>
    ''' Reports the current state and moves the digitizer one step on; while it reads its
    ''' calibration, the digitizer reports that state alone.
    ''' </summary>
    Private Function PollState() As JObject
        If _readingCalibration Then
            _readingCalibration = False
            Return New JObject From {{"DigitizerState", "Init"}}
        End If
        Dim state As New JObject
        ' Counted before this poll's step, so a finishing exposure is still seen as measuring.
        state("CountOfCachedMeasurements") = _measurements.Count
        Select Case _phase
            Case Phase.Offline
                state("DigitizerState") = "Offline"
                _idlePolls += 1
                If _sleepPendingSince Is Nothing AndAlso _idlePolls >= IdlePollsUntilSleepPending Then _sleepPendingSince = DateTime.Now
            Case Phase.ZeroInit
                state("DigitizerState") = "ZeroInit"
                _phase = Phase.ZeroStabilize
                _zeroStabilizingEnds = DateTime.Now + ZeroStabilizingDuration
            Case Phase.ZeroStabilize
                Dim remaining = _zeroStabilizingEnds - DateTime.Now
                If remaining > TimeSpan.Zero Then
                    state("DigitizerState") = "ZeroStabilize"
                    state("DgRemainingZeroStabilizingDuration") = CInt(Math.Ceiling(remaining.TotalSeconds))
                Else
                    _phase = Phase.Ready
                    state("DigitizerState") = If(IsManual(), "ReadyForExternalTrigger", "ZeroRefine")
                End If
            Case Phase.Ready
                state("DigitizerState") = If(IsManual(), "ReadyForExternalTrigger", "ZeroRefine")
                If _exposureArmed Then
                    _exposureArmed = False
                    _phase = Phase.Exposing
                    _exposurePolls = 0
                    _exposureStarted = Now.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
                End If
            Case Phase.Exposing
                state("DigitizerState") = If(IsManual(), "FreeRunMeasuring", "RadiationMeasurement")
                ' Id and start time name the exposure: the program matches these to the final results by both.
                state("RealTimeResults") = New JObject From {{"DgId", _nextId}, {"DgDateTime", _exposureStarted}, {"MsDose", 0.001 * (_exposurePolls + 1)}}
                _exposurePolls += 1
                ' An automatic exposure lasts one poll; a manual one until trigger/stop.
                If Not IsManual() Then FinishExposure()
        End Select
        state("DgTriggerMode") = If(IsManual(), "Manual", "Automatic")
        state("SysBatteryCharge") = _batteryCharge
        state("SysBatteryLevel") = If(_batteryCharge > 75, "High", If(_batteryCharge > 50, "Medium", If(_batteryCharge > 25, "Low", "VeryLow")))
        state("SysBatteryIsCharging") = False
        state("SysBatteryHasError") = False
        If _sleepPendingSince IsNot Nothing Then
            Dim secondsLeft = SecondsFromSleepPendingToSleep - CInt((DateTime.Now - _sleepPendingSince.Value).TotalSeconds)
            state("SysSleepState") = If(secondsLeft > 0, "SleepPending", "SleepImminent")
            state("SysSecondsUntilSleeping") = Math.Max(secondsLeft, 0)
        End If
        Return state
    End Function

    Private Function IsManual() As Boolean
        Return CStr(_settings("DgMeasurementMode")) = "Manual"
    End Function

    Private Sub FinishExposure()
        Dim results = CreateMeasurement()
        _measurements(CLng(results("DgId"))) = results
        _phase = Phase.Ready
        If _batteryCharge > 0 Then _batteryCharge -= 1
    End Sub

    ''' <summary>
    ''' Records one exposure's raw data (the sampled waves, base64 as the wave cache sends them)
    ''' into a file of its own and analyzes it.
    ''' </summary>
    Private Function CreateMeasurement() As JObject
        Dim voltage(WaveSampleCount - 1) As Single
        Dim rate(WaveSampleCount - 1) As Single
        For i = TriggerStartIndex To TriggerStopIndex - 1
            voltage(i) = 80.0F + (i Mod 10) * 0.1F
            rate(i) = 5.0F
        Next
        Dim recording As New JObject From {
            {"DgDateTime", If(_phase = Phase.Exposing, _exposureStarted, DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture))},
            {"DgSamplesPerSecond", SamplesPerSecond},
            {"DgTriggerStartIndex", TriggerStartIndex},
            {"DgTriggerStopIndex", TriggerStopIndex},
            {"MsVoltageWave", ToBase64(voltage)},
            {"MsRateWave", ToBase64(rate)}
        }
        Directory.CreateDirectory(YukonTcpServer.RawDataRecordingsDirectory)
        Dim rawFile = Path.Combine(YukonTcpServer.RawDataRecordingsDirectory, DateTime.Now.ToString("yyyyMMdd-HHmmss", CultureInfo.InvariantCulture) & "-" & _nextId & ".agRaw")
        File.WriteAllText(rawFile, recording.ToString(Newtonsoft.Json.Formatting.None))
        Return Analyze(recording, rawFile)
    End Function

    ''' <summary>
    ''' The results of a raw recording under a new id, its waves put into the wave cache: the dose
    ''' integrates the rate wave (mGy/s) and the peak voltage averages the voltage wave (kV) over the
    ''' exposure.
    ''' </summary>
    Private Function Analyze(recording As JObject, rawFile As String) As JObject
        Dim id = _nextId
        _nextId += 1
        Dim voltage = FromBase64(CStr(recording("MsVoltageWave")))
        Dim rate = FromBase64(CStr(recording("MsRateWave")))
        _waves(id) = {voltage, rate}
        Dim exposure = Enumerable.Range(CInt(recording("DgTriggerStartIndex")), CInt(recording("DgTriggerStopIndex")) - CInt(recording("DgTriggerStartIndex")))
        Return New JObject From {
            {"DgId", id},
            {"DgDateTime", recording("DgDateTime")},
            {"DgRawRecordingFileId", rawFile},
            {"MsDose", exposure.Sum(Function(i) CDbl(rate(i))) / 1000 / CInt(recording("DgSamplesPerSecond"))},
            {"MsAvePeakVoltage", Math.Round(1000 * exposure.Average(Function(i) CDbl(voltage(i))))}
        }
    End Function

    ''' <summary>
    ''' Without a query the preview (every tenth sample) comes in one reply; with
    ''' SamplesToSend=All every sample comes, in chunks of ChunkSampleCount selected by Chunk=n.
    ''' </summary>
    Private Function GetWaves(id As Long, query As String) As JObject
        Dim parameters = query.Split({"&"c}, StringSplitOptions.RemoveEmptyEntries).
            Select(Function(x) x.Split("="c)).ToDictionary(Function(x) x(0), Function(x) If(x.Length > 1, x(1), ""))
        Dim isFullWave = parameters.ContainsKey("SamplesToSend") AndAlso parameters("SamplesToSend") = "All"
        If isFullWave AndAlso _phase = Phase.Offline AndAlso _phaseBeforeStop <> Phase.Offline Then _pausedForWaveDownload = True
        If Not _waves.ContainsKey(id) Then Throw New DeviceErrorException(404, "No wave with this id")
        Dim waves = _waves(id)
        ' The host names the measurement inside WaveData too: the client hands on WaveData alone.
        Dim waveData As New JObject From {
            {"DgId", id},
            {"DgSamplesPerSecond", SamplesPerSecond},
            {"DgTriggerStartIndex", TriggerStartIndex},
            {"DgTriggerStopIndex", TriggerStopIndex}
        }
        Dim selected As Func(Of Single(), Single())
        If isFullWave Then
            Dim chunk = If(parameters.ContainsKey("Chunk"), Integer.Parse(parameters("Chunk"), CultureInfo.InvariantCulture), 0)
            Dim totalChunks = (WaveSampleCount + ChunkSampleCount - 1) \ ChunkSampleCount
            If chunk < 0 OrElse chunk >= totalChunks Then Throw New DeviceErrorException(400, "Chunk out of range")
            waveData("DgTotalChunks") = totalChunks
            waveData("DgChunkIndex") = chunk
            selected = Function(w) w.Skip(chunk * ChunkSampleCount).Take(ChunkSampleCount).ToArray()
        Else
            waveData("DgSamplesPerSecond") = SamplesPerSecond \ PreviewStep
            waveData("DgTriggerStartIndex") = TriggerStartIndex \ PreviewStep
            waveData("DgTriggerStopIndex") = TriggerStopIndex \ PreviewStep
            selected = Function(w) w.Where(Function(x, i) i Mod PreviewStep = 0).ToArray()
        End If
        waveData("Waves") = New JObject From {
            {"MsVoltageWave", ToBase64(selected(waves(0)))},
            {"MsRateWave", ToBase64(selected(waves(1)))}
        }
        Return New JObject From {{"DgId", id}, {"WaveData", waveData}}
    End Function

    Private Shared Function FromBase64(text As String) As Single()
        Dim bytes = Convert.FromBase64String(text)
        Dim samples(bytes.Length \ 4 - 1) As Single
        For i = 0 To samples.Length - 1
            If Not BitConverter.IsLittleEndian Then Array.Reverse(bytes, i * 4, 4)
            samples(i) = BitConverter.ToSingle(bytes, i * 4)
        Next
        Return samples
    End Function

    Private Shared Function ToBase64(samples As Single()) As String
        Dim bytes(samples.Length * 4 - 1) As Byte
        For i = 0 To samples.Length - 1
            Dim sampleBytes = BitConverter.GetBytes(samples(i))
            If Not BitConverter.IsLittleEndian Then Array.Reverse(sampleBytes)
            Array.Copy(sampleBytes, 0, bytes, i * 4, 4)
        Next
        Return Convert.ToBase64String(bytes)
    End Function

#End Region

#Region "File transfer"

    Private Function InitializeTransfer(body As JObject) As JObject
        Dim transferType = CheckedText(body, "transfer_type")
        _transfer = New FileTransfer With {.TransferType = transferType, .ExpectedBytes = CLng(body("transfer_bytes"))}
        Return New JObject From {{"transfer_type", transferType}}
    End Function

    Private Function TransferFile(body As JObject) As JObject
        If _transfer Is Nothing Then Throw New DeviceErrorException(409, "No file transfer was initialized")
        Dim fileName = CheckedText(body, "filename")
        Dim content = Convert.FromBase64String(CheckedText(body, "filecontent"))
        If Not CBool(body("append")) OrElse Not _transfer.Files.ContainsKey(fileName) Then _transfer.Files(fileName) = New List(Of Byte)
        _transfer.Files(fileName).AddRange(content)
        Return New JObject From {{"filename", fileName}, {"bytes_received", _transfer.Files(fileName).Count}}
    End Function

    ''' <summary>
    ''' The bytes received must add up to the transfer_bytes announced by initialize.
    ''' </summary>
    Private Function FinalizeTransfer(body As JObject) As JObject
        If _transfer Is Nothing Then Throw New DeviceErrorException(409, "No file transfer was initialized")
        Dim transferType = CheckedText(body, "transfer_type")
        If transferType <> _transfer.TransferType Then Throw New DeviceErrorException(409, "The transfer in progress is " & _transfer.TransferType)
        Dim received As Long = _transfer.Files.Values.Sum(Function(x) CLng(x.Count))
        If received <> _transfer.ExpectedBytes Then Throw New DeviceErrorException(400, "Received " & received & " bytes, expected " & _transfer.ExpectedBytes)
        If transferType = "library_json" AndAlso _transfer.Files.ContainsKey("library.json") Then
            _profileLibraryVersion = If(ReadFileVersion(_transfer.Files("library.json").ToArray()), _profileLibraryVersion)
        End If
        Dim result = New JObject From {{"transfer_type", transferType}, {"files", _transfer.Files.Count}, {"bytes", received}}
        _transfer = Nothing
        Return result
    End Function

    ''' <summary>
    ''' The fileVersion in a library.json's header, where the program reads it too; Nothing when
    ''' the content holds none.
    ''' </summary>
    Private Shared Function ReadFileVersion(content As Byte()) As String
        Try
            Using reader As New StreamReader(New MemoryStream(content))
                Return CStr(JObject.Parse(reader.ReadToEnd()).SelectToken("payload.header.fileVersion"))
            End Using
        Catch ex As Newtonsoft.Json.JsonException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The value's CRC-32 (UTF-8 bytes, 8 upper-case hex digits) must stand under name &amp; "_crc".
    ''' </summary>
    Private Shared Function CheckedText(body As JObject, name As String) As String
        Dim value = CStr(body(name))
        Dim crc = Crc32.HashToUInt32(Encoding.UTF8.GetBytes(If(value, ""))).ToString("X8", CultureInfo.InvariantCulture)
        If value Is Nothing OrElse Not String.Equals(crc, CStr(body(name & "_crc")), StringComparison.OrdinalIgnoreCase) Then
            Throw New DeviceErrorException(400, "CRC mismatch in " & name)
        End If
        Return value
    End Function

#End Region

    Private Shared Function Ok(body As JObject) As String
        Return " 1 OK" & vbCrLf & body.ToString(Newtonsoft.Json.Formatting.None)
    End Function

    Private Shared Function [Error](code As Integer, description As String) As String
        Return " 1 ERROR" & vbCrLf & New JObject From {{"ErrorCode", code}, {"ErrorDescription", description}}.ToString(Newtonsoft.Json.Formatting.None)
    End Function

    Private Class DeviceErrorException
        Inherits Exception

        Public ReadOnly Property Code As Integer

        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

End Class
