Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Security.Cryptography
Imports System.Xml
Imports Obdedex.LogWrapper

''' <summary>
''' Keeps the trial state encrypted in one file of the file storage. No file yet means a new trial;
''' a file that cannot be read or decrypted gives a temporary state that is still a trial with no
''' measurements left.
''' </summary>
Public Class TrialModeStorage
    Implements IPersistTheTrialMode

    ''' <summary>
    ''' Measurements a trial starts with when no file exists yet.
    ''' </summary>
    Public Const NewTrialMeasurementCount As Integer = 200
    Public Const DefaultFileName As String = "TrialMode.dat"

    Private Shared ReadOnly Log As New Logger(GetType(TrialModeStorage))

    Private ReadOnly _fileStorage As IAmAFileStorage
    Private ReadOnly _serializer As TrialModeSerializer
    Private ReadOnly _cypher As ICypherAString
    Private ReadOnly _fileName As String

    Public Sub New(fileStorage As IAmAFileStorage, serializer As TrialModeSerializer, cypher As ICypherAString, Optional fileName As String = DefaultFileName)
        If fileStorage Is Nothing Then Throw New ArgumentNullException(NameOf(fileStorage))
        If serializer Is Nothing Then Throw New ArgumentNullException(NameOf(serializer))
        If cypher Is Nothing Then Throw New ArgumentNullException(NameOf(cypher))
        _fileStorage = fileStorage
        _serializer = serializer
        _cypher = cypher
        _fileName = fileName
    End Sub

    Public Function Load() As IAmATrialMode Implements IPersistTheTrialMode.Load
        Try
            ' Only a missing file starts a new trial; a file that exists but fails to read never
            ' resets the count.
            If Not _fileStorage.FileExists(_fileName) Then
                Return New StoredTrialMode(NewTrialMeasurementCount, True, False)
            End If
            ' Reverses Save: read, decrypt, parse. Text made with another password fails here as
            ' CryptographicException or FormatException.
            Return _serializer.Deserialize(_cypher.Decrypt(_fileStorage.ReadFile(_fileName)))
        Catch ex As Exception When TypeOf ex Is CryptographicException OrElse TypeOf ex Is FormatException OrElse
                                   TypeOf ex Is XmlException OrElse TypeOf ex Is ArgumentNullException OrElse
                                   TypeOf ex Is IsolatedStorageException OrElse TypeOf ex Is IOException
            ' Only the listed exception types are caught; any other propagates to the caller
            ' unlogged.
            Log.Log(LogLevel.Warning, "Trial state could not be read.", ex)
            ' Zero measurements keep a damaged or foreign file from granting any; IsTemporary sets
            ' this state apart from a stored, exhausted trial.
            Return New StoredTrialMode(0, True, True)
        End Try
    End Function

    Public Sub Save(trialMode As IAmATrialMode) Implements IPersistTheTrialMode.Save
        ' A Nothing trialMode throws in Serialize before anything is written; each save draws a
        ' new IV, so equal states give different file contents.
        _fileStorage.WriteFile(_fileName, _cypher.Encrypt(_serializer.Serialize(trialMode)))
    End Sub
End Class
