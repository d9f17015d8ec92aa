' Builds a MeasurementSession from a session file. The steps are: read the JSON text through an
' IFileSystem, convert it to a YukonDataDictionary, take its "ExposureCollection", and turn each
' exposure into a measured SingleMeasurement together with any base64-encoded waves.
' Region-of-interest measurements taken from each whole-frame measurement are then inserted into a
' copy of the session after their source measurement, and hierarchical indices are built last.
' Missing or malformed files fail with YukonSessionLoaderException.
Imports System.IO.Abstractions
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
Friend Class YukonSessionLoader
	Private ReadOnly _fileSystem As IFileSystem
	Private ReadOnly _rawResultConverter As New YukonDataToRawResultsConverter

	''' <summary>
	''' Uses the real file system; the other constructor accepts any IFileSystem.
	''' </summary>
	Friend Sub New()
		Me.New(New FileSystem)
	End Sub

	Friend Sub New(fileSystem As IFileSystem)
		_fileSystem = fileSystem
	End Sub

	''' <summary>
	''' Checks only the extension, ignoring case, so "run.AGX" passes; the file is not opened.
	''' </summary>
	Friend Shared Function IsYukonSession(fileName As String) As Boolean
		Return fileName.EndsWith(".agx", StringComparison.OrdinalIgnoreCase)
	End Function

	Friend Function Load(fileName As String) As MeasurementSession
		Dim extractedExposureCollectionDictionary = ExtractMeasurements(ReadJsonFile(fileName))
		Dim measurementCollection = ConvertExposureCollection(extractedExposureCollectionDictionary)
		Dim sessionWithRoiMeasurements = CreateSessionWithRoiMeasurements(New MeasurementSession(measurementCollection, fileName))
		HierarchicalIndexBuilder.BuildHierarchicalIndices(sessionWithRoiMeasurements.Measurements)
		Return sessionWithRoiMeasurements
	End Function

	Private Function ReadJsonFile(filePath As String) As JsonDocument
		' Checked first, so a missing file gives a loader exception instead of an IO exception.
		If Not _fileSystem.File.Exists(filePath) Then Throw New YukonSessionLoaderException("Session file does not exist!")
		Dim json As String = _fileSystem.File.ReadAllText(filePath)
		Return New JsonDocument(json)
	End Function

	Private Shared Function ExtractMeasurements(jsonDocument As JsonDocument) As YukonDataDictionary
		Dim yukonDataDictionary As YukonDataDictionary
		Try
			yukonDataDictionary = JsonDocumentToYukonDataConverter.Convert(jsonDocument)
		Catch e As JsonConversionException
			Throw New YukonSessionLoaderException("Session file is invalid!", e)
		End Try
		If Not yukonDataDictionary.ContainsKey("ExposureCollection") Then Throw New YukonSessionLoaderException("Session file is invalid!")
		' DirectCast throws if the entry exists but is not a dictionary.
		Return DirectCast(yukonDataDictionary.Item("ExposureCollection"), YukonDataDictionary)
	End Function

	Private Function ConvertExposureCollection(exposureCollection As YukonDataDictionary) As MeasurementCollection
		Dim measurementCollection As New MeasurementCollection()
		' Only the values are used; the keys of the exposure collection are dropped, and the
		' measurements follow the collection's enumeration order.
		For Each dataDictionary In exposureCollection.Values
			Dim measurement As SingleMeasurement = ConvertExposure(DirectCast(dataDictionary, YukonDataDictionary))
			measurementCollection.Items.Add(measurement)
		Next
		Return measurementCollection
	End Function

	Private Function ConvertExposure(yukonMeasurement As YukonDataDictionary) As SingleMeasurement
		' Converted before UpdateWavesIfAny removes "Waves" from the same dictionary.
		Dim rawResultDictionary = _rawResultConverter.Convert(yukonMeasurement)
		Dim measurement As New SingleMeasurement
		Dim measurementTranslator As New MeasurementResultTranslator(measurement)
		measurementTranslator.UpdateResults(rawResultDictionary)
		UpdateWavesIfAny(yukonMeasurement, measurement)
		Dim manipulator As New MeasurementManipulator(measurement)
		manipulator.SetState(Obdedex.MeasurementFramework.Measurement.MeasurementState.Measured)
		Return measurement
	End Function

	Private Sub UpdateWavesIfAny(results As YukonDataDictionary, measurement As SingleMeasurement)
		' Exposures without waves only get their scalar results.
		If Not results.ContainsKey("Waves") Then Return
		Dim waves = TryCast(results.Item("Waves"), YukonDataDictionary)
		Dim waveDictionary As New YukonDataDictionary
		For Each wave In waves
			waveDictionary.Add(wave.Key, DecodeBase64Wave(CStr(wave.Value)))
		Next
		Dim converter As New YukonDataToRawResultsConverter
		Dim justWaveDictionary = converter.Convert(waveDictionary)
		' This removes the entry from the caller's dictionary, so the remaining results can be
		' converted without waves and passed to the translator together with the wave data.
		results.Remove("Waves")
		Dim justWavelessYukonDataDictionary = converter.Convert(results)

		If justWaveDictionary.Count > 0 Then
			Dim waveTranslator = (New MeasurementWaveResultTranslatorFactory(Of MeasurementFullWaveResultTranslator)()).Create(measurement)
			waveTranslator.UpdateWaveResults(justWavelessYukonDataDictionary, justWaveDictionary)
		End If
	End Sub

	''' <summary>
	''' BlockCopy uses the platform's native byte order. The byte count must be a multiple of four:
	''' 8 bytes give a two-element array, but 10 bytes would also give two elements, and copying all
	''' 10 bytes then throws.
	''' </summary>
	Private Function DecodeBase64Wave(value As String) As Single()
		Dim bytes = Convert.FromBase64String(value)
		Dim samples(bytes.Length \ 4 - 1) As Single
		Buffer.BlockCopy(bytes, 0, samples, 0, bytes.Length)
		Return samples
	End Function

	Private Function CreateSessionWithRoiMeasurements(session As MeasurementSession) As MeasurementSession
		Dim creator As New ProfileWithRoiMeasurementExtractor(New CommonTypes.MeasurementCreatorConfigurationForRegionModeExtraction)
		Dim itemList As List(Of SingleMeasurement)
		' ROI measurements are inserted into the cloned collection, while the loop reads the
		' original, so inserts do not disturb the iteration.
		Dim sessionWithRoiMeasurements As New MeasurementSession(session.Measurements.Clone, session.FileName)
		For Each wholeFrameMeasurement In session.Measurements.Items
			itemList = creator.CreateRoiMeasurements(wholeFrameMeasurement).ToList()
			For Each roiMeasurement In itemList
				roiMeasurement = CommonTypes.ItemTypesUpgrader.UpgradeMeasurement(roiMeasurement)
				itemList.IndexOf(roiMeasurement)
				' The position follows the source measurement's Index; for example, a whole frame
				' with Index 2 and an ROI at list position 0 gives an insertion at 3.
				Dim measurementPosition = wholeFrameMeasurement.Index + itemList.IndexOf(roiMeasurement) + 1
				sessionWithRoiMeasurements.Measurements.Items.Insert(measurementPosition, roiMeasurement)
			Next
		Next
		Return sessionWithRoiMeasurements
	End Function
End Class
End Namespace
