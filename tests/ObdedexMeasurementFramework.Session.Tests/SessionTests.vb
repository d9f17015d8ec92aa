Imports System.IO
Imports System.IO.Abstractions
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

''' <summary>
''' Item, sensor and device types with fixed GUIDs, which the test requires a reopened session to
''' map back to these very objects.
''' </summary>
Public NotInheritable Class TestTypes
    Private Shared ReadOnly Labels As New FixedLabelResourceManager()
    Public Shared ReadOnly Sensor As New SensorType(New Guid("5E7A1B2C-0000-4000-8000-000000000001"), Labels.LabelResource("Sensor"))
    Public Shared ReadOnly Device As New DeviceType(New Guid("5E7A1B2C-0000-4000-8000-000000000002"), Labels.LabelResource("Device"))

    ''' <summary>
    ''' n indexes Items from 0 to 11; any other n throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function Item(n As Integer) As MeasurementItemIdentifierTriple
        Return New MeasurementItemIdentifierTriple(Items(n), Sensor, Device)
    End Function

    Public Shared ReadOnly Item0 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000000"), Labels.LabelResource("Item0"))
    Public Shared ReadOnly Item1 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000001"), Labels.LabelResource("Item1"))
    Public Shared ReadOnly Item2 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000002"), Labels.LabelResource("Item2"))
    Public Shared ReadOnly Item3 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000003"), Labels.LabelResource("Item3"))
    Public Shared ReadOnly Item4 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000004"), Labels.LabelResource("Item4"))
    Public Shared ReadOnly Item5 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000005"), Labels.LabelResource("Item5"))
    Public Shared ReadOnly Item6 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000006"), Labels.LabelResource("Item6"))
    Public Shared ReadOnly Item7 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000007"), Labels.LabelResource("Item7"))
    Public Shared ReadOnly Item8 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000008"), Labels.LabelResource("Item8"))
    Public Shared ReadOnly Item9 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000009"), Labels.LabelResource("Item9"))
    Public Shared ReadOnly Item10 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000010"), Labels.LabelResource("Item10"))
    Public Shared ReadOnly Item11 As New ItemType(New Guid("5E7A1B2C-0000-4000-8000-100000000011"), Labels.LabelResource("Item11"))
    ''' <summary>
    ''' Shared field initializers run in declaration order, so this array must come after
    ''' Item0–Item11 or it would hold Nothing.
    ''' </summary>
    Private Shared ReadOnly Items As ItemType() = {Item0, Item1, Item2, Item3, Item4, Item5, Item6, Item7, Item8, Item9, Item10, Item11}
End Class

Public Class SessionTests
    Implements IDisposable

    ''' <summary>
    ''' Unique to each test instance, and deleted in Dispose.
    ''' </summary>
    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "SessionTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_directory)
    End Sub

    ''' <summary>
    ''' One value of each kind that a saved session must keep; value i goes under Item(i), so the 11
    ''' values use Item0–Item10 and leave Item11 for the second measurement.
    ''' </summary>
    Private Shared Function AllValues() As ValueBase()
        ' Three samples starting at 0.5 s, 1 ms apart.
        Dim wave As New ValueOfWave(New WaveData({1.0F, 2.5F, -3.0F}, 0.5, 0.001), 4, StandardUnits.Gray)
        ' An altered wave of two samples at 2 ms with a 500 Hz bandwidth, attached so the save
        ' must keep it as well.
        Dim filtered As New BandwidthFilteredWave(wave.Data)
        filtered.SetValues({1.5F, 2.0F}, 0.002, 500)
        wave.AlteredWave = filtered
        Return {
            New ValueOfDouble(1.25, 4, StandardUnits.GrayPerSecond),
            New ValueOfDouble(3.5, 3, StandardConversionUnits.Röntgen),
            New ValueOfInteger(7),
            New ValueOfBoolean(True),
            New ValueOfString("a comment"),
            New ValueOfDateTime(#2024-03-01 12:34:56#),
            New ValueOfSensorType(TestTypes.Sensor),
            New ValueOfMeasurementId(New MeasurementId(Guid.NewGuid())),
            New ValueOfTimeInterval(New TimeIntervalData(0.1, 0.5), 3, StandardUnits.Second),
            wave,
            New ValueEmpty()
        }
    End Function

    ''' <summary>
    ''' Waves are compared sample by sample along with their altered wave, abstract types by
    ''' reference, and all other values through IsEqual; a value with a unit must also keep its unit
    ''' symbol.
    ''' </summary>
    Private Shared Sub AssertSameValue(expected As ValueBase, actual As ValueBase)
        Assert.IsType(expected.GetType(), actual)
        Dim expectedWave = TryCast(expected, ValueOfWave)
        If expectedWave IsNot Nothing Then
            Dim actualWave = DirectCast(actual, ValueOfWave)
            Assert.Equal(expectedWave.Data.Wave, actualWave.Data.Wave)
            Assert.Equal(expectedWave.Data.SampleInterval, actualWave.Data.SampleInterval)
            ' Only a BandwidthFilteredWave was attached, so that type must come back.
            Assert.IsType(Of BandwidthFilteredWave)(actualWave.AlteredWave)
            Assert.Equal(expectedWave.AlteredWave.Wave, actualWave.AlteredWave.Wave)
            Assert.Equal(500, DirectCast(actualWave.AlteredWave, BandwidthFilteredWave).BandwidthHertz)
            Assert.Equal(expectedWave.Unit.Symbol, actualWave.Unit.Symbol)
        ElseIf TypeOf expected.Data Is AbstractType Then
            ' Sensor types must resolve to the same instance, not to a copy.
            Assert.Same(expected.Data, actual.Data)
        Else
            Assert.True(expected.IsEqual(actual), $"{expected.GetType().Name}: {expected} <> {actual}")
        End If
        If TypeOf expected Is IHaveAUnit Then
            Assert.Equal(DirectCast(expected, IHaveAUnit).Unit.Symbol, DirectCast(actual, IHaveAUnit).Unit.Symbol)
        End If
    End Sub

    <Fact>
    Public Sub SavedSessionOpensWithTheSameItemsAndValues()
        Dim values = AllValues()
        Dim first As New SingleMeasurement()
        For i = 0 To values.Length - 1
            first.MeasurementItemCollection.Add(New MeasurementItem(values(i), TestTypes.Item(i)))
        Next
        Dim firstManipulator As New MeasurementManipulator(first)
        ' Set to Finished to check that the state survives the save.
        firstManipulator.SetState(MeasurementState.Finished)
        ' A second measurement with a single string item, to check order and index.
        Dim second = SingleMeasurement.GetCompletelyEmpty()
        second.MeasurementItemCollection.Add(New MeasurementItem(New ValueOfString("second"), TestTypes.Item(11)))
        Dim collection As New MeasurementCollection()
        collection.Items.Add(first)
        collection.Items.Add(second)
        Dim session As New MeasurementSession(collection, "", "Phantom", Guid.NewGuid(), #2024-03-02 08:00:00#)
        ' A session built from an existing collection starts out unchanged.
        Assert.True(session.SessionHasChanged = False)

        Dim fileName = Path.Combine(_directory, "session.agold3")
        ' No raw data is passed, so only the session file is written.
        session.SaveAs(New FileSystem(), fileName, Nothing)
        Assert.Equal(fileName, session.FileName)

        ' Reopening must return the id, the title, the update time and the unchanged flag.
        Dim opened = MeasurementSession.Open(fileName)
        Assert.IsType(Of MeasurementSession)(opened)
        Assert.Equal(session.Id, opened.Id)
        Assert.Equal("Phantom", opened.Title)
        Assert.Equal(session.UpdatedAt, opened.UpdatedAt)
        Assert.False(opened.SessionHasChanged)
        Assert.Equal(2, opened.Measurements.Items.Count)
        Dim openedFirst = opened.Measurements.Items(0)
        Assert.Equal(MeasurementState.Finished, openedFirst.MeasurementState)
        ' The second measurement keeps index 1.
        Assert.Equal(1, opened.Measurements.Items(1).Index)
        Dim expectedItems = first.MeasurementItemCollection.Items().ToList()
        Dim actualItems = openedFirst.MeasurementItemCollection.Items().ToList()
        Assert.Equal(expectedItems.Count, actualItems.Count)
        For i = 0 To expectedItems.Count - 1
            ' Items are compared in order, both identifier and value, and each item type must be
            ' the same instance as the test's.
            Assert.Equal(expectedItems(i).IdentifierTriple, actualItems(i).IdentifierTriple)
            Assert.Same(expectedItems(i).IdentifierTriple.ItemType, actualItems(i).IdentifierTriple.ItemType)
            AssertSameValue(expectedItems(i).Result, actualItems(i).Result)
        Next
        Assert.Equal("second", opened.Measurements.Items(1).MeasurementItemCollection.Items().Single().Result.Data)
    End Sub

    <Fact>
    Public Sub OpeningAFileThatIsNoSessionFails()
        ' A plain text file that carries the session file's extension.
        Dim fileName = Path.Combine(_directory, "notes.agold3")
        File.WriteAllText(fileName, "not a session")
        Assert.Throws(Of MeasurementSessionException)(Function() MeasurementSession.Open(fileName))
    End Sub

    <Fact>
    Public Sub MissingRawDataFailsTheSaveWithRawDataNotFound()
        Dim session As New MeasurementSession()
        ' One raw data entry whose file does not exist.
        Dim rawData As New Dictionary(Of String, List(Of Tuple(Of String, String))) From {
            {"RawDataCollection", New List(Of Tuple(Of String, String)) From {Tuple.Create(Path.Combine(_directory, "missing.raw"), "exposure1")}}}
        Dim fileName = Path.Combine(_directory, "raw.rawgold3")

        ' The save fails with a MeasurementSessionException wrapping RawDataNotFoundException, and
        ' no file is left behind.
        Dim ex = Assert.Throws(Of MeasurementSessionException)(Sub() session.SaveAs(New FileSystem(), fileName, rawData))
        Assert.IsType(Of RawDataNotFoundException)(ex.InnerException)
        Assert.False(File.Exists(fileName))
    End Sub

    <Fact>
    Public Sub ChangesMarkTheSessionAndUndoRestoresAMeasurementAtItsPlace()
        Dim session As New MeasurementSession()
        Dim items = session.Measurements.Items
        Dim a As New SingleMeasurement(), b As New SingleMeasurement(), c As New SingleMeasurement()
        ' Adding measurements marks the session as changed, and saving clears the mark.
        items.Add(a) : items.Add(b) : items.Add(c)
        Assert.True(session.SessionHasChanged)
        session.SaveAs(New FileSystem(), Path.Combine(_directory, "undo.agold3"), Nothing)
        Assert.False(session.SessionHasChanged)

        ' Removing b marks the session as changed and moves c from index 2 to 1.
        items.RemoveWithUndoOption(b)
        Assert.True(session.SessionHasChanged)
        Assert.Equal(1, c.Index)
        ' UndoRemove returns b and puts it back at index 1, pushing c to 2; once that single
        ' removal is undone, nothing is left to undo.
        Assert.Same(b, items.UndoRemove())
        Assert.Equal(1, b.Index)
        Assert.Equal(2, c.Index)
        Assert.False(items.CanUndoRemove())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_directory) Then Directory.Delete(_directory, True)
    End Sub

End Class
