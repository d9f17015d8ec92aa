Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Measurement.Values
Imports System.IO
Imports Talbelia.Devices

''' <summary>
''' Erstellt eine Session mit DummyMessungen zu Designzwecken.
''' </summary>
Public Class DesignTimeSessionFactory

    ''' <summary>
    ''' Only shared members exist, so the class is never instantiated.
    ''' </summary>
    Private Sub New()

    End Sub


    ''' <summary>
    ''' Creates a Design time session from the ViewModel ressource file.
    ''' </summary>
    Public Shared Function CreateSessionFromRessource() As MeasurementSession
        Dim byteSession As Byte() = My.Resources.ViewModelResources.DesignTimeSession
        Dim path = FileIO.FileSystem.GetTempFileName()
        FileIO.FileSystem.WriteAllBytes(path, byteSession, False)
        ' Open takes a path, so the resource bytes go through a temp file that is deleted right
        ' after Open returns.
        Dim session = MeasurementSession.Open(path)
        FileIO.FileSystem.DeleteFile(path)
        Return session
    End Function


    ''' <summary>
    ''' Erstellt eine Session mit DummyMessungen zu Designzwecken.
    ''' </summary>
    Public Shared Function CreateSession(device As MeasurementDevice) As MeasurementSession

        ' Seeds from the seconds since midnight, so runs differ.
        Randomize(Timer)

        Dim measurementCollection As New MeasurementCollection()
        ' Rnd() is in [0, 1), giving [1, 7); CInt then rounds to 1..7, e.g. 0.95 gives 6.7 and
        ' then 7.
        Dim measurementCount As Single = Rnd() * 6 + 1

        ' Dummy Messungen generieren
        AddDummyMeasurements(measurementCollection, CInt(measurementCount), device)


        Return New MeasurementSession(measurementCollection, "DummySession")
    End Function

    ''' <summary>
    ''' An Hand der verfügbaren Kanäle des Gerätes ModelType werden Messungen erstellt.
    ''' </summary>
    Private Shared Sub AddDummyMeasurements(collection As MeasurementCollection, measurementCount As Integer, device As MeasurementDevice)

        Dim nextMeasurement As SingleMeasurement

        ' Dummy Messungen erstellen
        For i As Integer = 1 To measurementCount

            nextMeasurement = CreateDummyMeasurement(device)
            collection.Items.Add(nextMeasurement)

        Next

    End Sub

    Private Shared Function CreateDummyMeasurement(device As MeasurementDevice) As SingleMeasurement

        Return DummyMeasurementFactory.CreateDummyMeasurement(device, True)

    End Function

End Class
