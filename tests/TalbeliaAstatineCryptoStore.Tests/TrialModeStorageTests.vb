Imports System.IO.IsolatedStorage
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test, so each test gets its own file name, and Dispose
''' removes that file afterwards.
''' </summary>
Public Class TrialModeStorageTests
    Implements IDisposable

    ' A file of its own in the machine store, so the program's trial state is never touched.
    Private ReadOnly _fileName As String = "TrialModeTest-" & Guid.NewGuid().ToString("N") & ".dat"

    ''' <summary>
    ''' This lets a test choose the cipher password instead of the one read from the Windows drive
    ''' serial.
    ''' </summary>
    Private Class FixedPassword
        Implements IAmAPasswordStore
        Public Property Password As String
        Public Function GetPassword() As String Implements IAmAPasswordStore.GetPassword
            Return Password
        End Function
    End Class

    ''' <summary>
    ''' A program start: the same objects the program builds (TrialModeAdapterFactory), on the
    ''' machine-scoped isolated storage.
    ''' </summary>
    Private Function Start(Optional passwordStore As IAmAPasswordStore = Nothing) As TrialModeStorage
        Dim storage As New IsolatedStorage(IsolatedStorageScope.Machine)
        ' With no store given, the password comes from WindowsDriveSerialPasswordStore, as it does
        ' at a real program start.
        Return New TrialModeStorage(storage, New TrialModeSerializer, New StringCypher(If(passwordStore, New WindowsDriveSerialPasswordStore())), _fileName)
    End Function

    ''' <summary>
    ''' This is a plain state object that is passed to Save.
    ''' </summary>
    Private Class Measured
        Implements IAmATrialMode
        Public Property MeasurementsRemainingCount As Integer Implements IAmATrialMode.MeasurementsRemainingCount
        Public Property IsTrialModeActive As Boolean Implements IAmATrialMode.IsTrialModeActive
        Public Property IsTemporary As Boolean Implements IAmATrialMode.IsTemporary
    End Class

    <Fact>
    Public Sub TrialCountsDownAndSurvivesARestart()
        ' On a missing file, Load gives an active, non-temporary trial with the full
        ' NewTrialMeasurementCount.
        Dim trial = Start().Load()
        Assert.True(trial.IsTrialModeActive)
        Assert.False(trial.IsTemporary)
        Assert.Equal(TrialModeStorage.NewTrialMeasurementCount, trial.MeasurementsRemainingCount)

        ' Two measurements, each saved the way the trial adapter saves them.
        Dim storage = Start()
        ' Each pass loads the stored count and saves one less, so the count ends
        ' NewTrialMeasurementCount - 2.
        For i = 1 To 2
            Dim current = storage.Load()
            storage.Save(New Measured With {.MeasurementsRemainingCount = current.MeasurementsRemainingCount - 1, .IsTrialModeActive = True})
        Next

        ' A new storage object must read the state back from the file, not from memory.
        Dim afterRestart = Start().Load()
        Assert.Equal(TrialModeStorage.NewTrialMeasurementCount - 2, afterRestart.MeasurementsRemainingCount)
        Assert.True(afterRestart.IsTrialModeActive)
    End Sub

    <Fact>
    Public Sub StateIsStoredEncrypted()
        Start().Save(New Measured With {.MeasurementsRemainingCount = 7, .IsTrialModeActive = True})
        Using store As New IsolatedStorage(IsolatedStorageScope.Machine)
            ' Neither the type name nor the property name may appear in the bytes on disk.
            Dim raw = store.ReadFile(_fileName)
            Assert.DoesNotContain("TrialMode", raw)
            Assert.DoesNotContain("MeasurementsRemainingCount", raw)
        End Using
    End Sub

    <Fact>
    Public Sub StateFromAnotherMachineKeyIsAnExpiredTemporaryTrial()
        ' The state is written under one key: 150 measurements, trial inactive.
        Start(New FixedPassword With {.Password = "1234ABCD"}).Save(New Measured With {.MeasurementsRemainingCount = 150, .IsTrialModeActive = False})

        ' A different key cannot recover the saved 150/inactive state. Load then reports a
        ' temporary, active trial with 0 measurements left, so the trial cannot be extended this
        ' way.
        Dim trial = Start(New FixedPassword With {.Password = "DCBA4321"}).Load()

        Assert.True(trial.IsTemporary)
        Assert.True(trial.IsTrialModeActive)
        Assert.Equal(0, trial.MeasurementsRemainingCount)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using store As New IsolatedStorage(IsolatedStorageScope.Machine)
            store.DeleteFile(_fileName)
        End Using
    End Sub
End Class
