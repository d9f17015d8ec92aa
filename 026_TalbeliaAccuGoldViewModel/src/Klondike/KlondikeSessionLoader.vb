' Loads a saved session file into a MeasurementSession. The file text is read through an
' IFileSystem and parsed by the Klondike JSON parser into a key/value dictionary. That is
' converted via IdTupleDictionary into a KlondikeDataDictionary, and its "ExposureCollection"
' entry becomes finished SingleMeasurements one exposure at a time. A missing file, malformed JSON
' or a missing collection each surface as KlondikeSessionLoaderException. Parser errors are first
' wrapped as JsonConversionException and then wrapped again by the loader.
Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike

    Friend Class KlondikeSessionLoaderException
        Inherits Exception


        Friend Sub New()
            MyBase.New
        End Sub

        Friend Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Friend Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class

    Friend Class KlondikeSessionLoader

        ''' <summary>
        ''' Abstracted so tests can supply an in-memory file system; the parameterless constructor
        ''' uses the real one.
        ''' </summary>
        Private ReadOnly _fileSystem As IFileSystem
        Private ReadOnly _rawResultConverter As KlondikeDataToRawResultsConverter

        Friend Shared Function IsKlondikeSession(fileName As String) As Boolean
            ' A plain EndsWith is case-sensitive, so "a.AGX" returns False, and a Nothing name
            ' throws.
            Return fileName.EndsWith(".agx")
        End Function

        Friend Sub New()
            Me.New(New FileSystem())
        End Sub

        Friend Sub New(fileSystem As IFileSystem)
            Me._fileSystem = fileSystem
            _rawResultConverter = New KlondikeDataToRawResultsConverter()
        End Sub

        ''' <summary>
        ''' Each step throws KlondikeSessionLoaderException on its own failure, so a session is only
        ''' built from a fully converted collection.
        ''' </summary>
        Friend Function Load(fileName As String) As MeasurementSession
            Dim document = ReadJsonFile(fileName)

            Dim exposures = ExtractMeasurements(document)

            Dim converted = ConvertKlondikeExposureCollection(exposures)

            Return New MeasurementSession(converted, fileName)
        End Function

        Private Function ReadJsonFile(filePath As String) As JsonDocument
            If Not _fileSystem.File.Exists(filePath) Then
                Throw New KlondikeSessionLoaderException("Session file does not exist!")
            End If

            Dim jsonDocumentString = _fileSystem.File.ReadAllText(filePath)
            ' The whole file is read into memory before parsing, and JsonDocument only carries the
            ' text.
            Return New JsonDocument(jsonDocumentString)
        End Function

        Private Function ExtractMeasurements(document As JsonDocument) As KlondikeDataDictionary
            Dim output As KlondikeDataDictionary

            Try
                output = JsonDocumentToKlondikeDataConverter.Convert(document)
            Catch e As JsonConversionException
                Throw New KlondikeSessionLoaderException("Session file is invalid!", e)
            End Try

            If Not output.ContainsKey("ExposureCollection") Then
                Throw New KlondikeSessionLoaderException("Session file is invalid!")
            End If

            ' The entry must itself be a KlondikeDataDictionary; otherwise CType throws
            ' InvalidCastException rather than the loader's own exception.
            Return CType(output("ExposureCollection"), KlondikeDataDictionary)
        End Function

        Private Function ConvertKlondikeExposureCollection(klondikeExposureCollection As KlondikeDataDictionary) As MeasurementCollection
            Dim measurements = New MeasurementCollection()

            ' Only the values are used. Each must be a KlondikeDataDictionary, and measurements
            ' are added in the dictionary's enumeration order.
            For Each klondikeExposure In klondikeExposureCollection.Values
                Dim measurement = ConvertKlondikeExposure(CType(klondikeExposure, KlondikeDataDictionary))
                measurements.Items.Add(measurement)
            Next

            Return measurements
        End Function

        Private Function ConvertKlondikeExposure(klondikeMeasurement As KlondikeDataDictionary) As SingleMeasurement
            ' One converter instance, created in the constructor, is reused for every exposure.
            Dim rawResults = _rawResultConverter.Convert(klondikeMeasurement)

            Dim measurement = New SingleMeasurement()

            Dim resultTranslator = New MeasurementResultTranslator(measurement)
            resultTranslator.UpdateResults(rawResults)

            Dim manipulator = New MeasurementManipulator(measurement)
            ' Every loaded measurement is set to Finished after its results are filled in.
            manipulator.SetState(MeasurementState.Finished)

            Return measurement
        End Function
    End Class

    Friend Class JsonConversionException
        Inherits Exception


        Friend Sub New()
            MyBase.New
        End Sub

        Friend Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Friend Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class

    Friend Class JsonDocument
        Friend ReadOnly Property Content() As String

        Friend Sub New(documentContent As String)
            Me.Content = documentContent
        End Sub

    End Class

    Friend Class JsonDocumentToKlondikeDataConverter

        ''' <summary>
        ''' The private constructor leaves the Shared Convert as the only way in.
        ''' </summary>
        Private Sub New()
        End Sub

        Friend Shared Function Convert(document As JsonDocument) As KlondikeDataDictionary
            Dim jsonContent = document.Content
            Dim keyValues = ParseJsonContent(jsonContent)
            Dim descriptorsWithIds = Global.Talbelia.Klondike.KlondikeProtocol.Contracts.IdTupleDictionary.Convert(keyValues)
            Return KlondikeDataDictionary.Convert(descriptorsWithIds)
        End Function

        Private Shared Function ParseJsonContent(content As String) As Global.Talbelia.Klondike.KlondikeProtocol.Contracts.KeyValueDictionary
            ' A new parser is created on each call. Only its JsonParseException is translated, and
            ' other exceptions pass through untouched.
            Dim parser As Global.Talbelia.Klondike.KlondikeProtocol.Contracts.IParseReply = New Global.Talbelia.Klondike.KlondikeProtocol.Json.JsonParser()

            Try
                Return parser.GetResults(content)
            Catch e As Global.Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions.JsonParseException
                Throw New JsonConversionException("JSON document is invalid!", e)
            End Try
        End Function
    End Class
End Namespace
