Imports System.IO
Imports System.Text
Imports System.Threading
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Helpers.AutoExport
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Xunit

''' <summary>
''' The automatic CSV log the Model writes each finished measurement to.
''' </summary>
Public Class CsvMeasurementLoggerTests

    ''' <summary>Keeps the log's text in memory.</summary>
    Private Class MemoryFileSystem
        Implements IAmAFileSystem
        ''' <summary>
        ''' Both write methods land here whatever path they are given, so the test reads the log
        ''' without touching the disk.
        ''' </summary>
        Public ReadOnly Text As New StringBuilder()
        Public Sub AppendText(path As String, text As String) Implements IAmAFileSystem.AppendText
            Me.Text.Append(text)
        End Sub
        Public Sub WriteText(path As String, text As String) Implements IAmAFileSystem.WriteText
            ' WriteText replaces all the text, as rewriting a file would, while AppendText only
            ' adds to it.
            Me.Text.Clear().Append(text)
        End Sub
        Public Function CreateDirectory(path As String) As DirectoryInfo Implements IAmAFileSystem.CreateDirectory
            Return New DirectoryInfo(path)
        End Function
        Public Function DirectoryExists(path As String) As Boolean Implements IAmAFileSystem.DirectoryExists
            Return True
        End Function
    End Class

    Private Class Logger
        Inherits CsvMeasurementLogger
        Public Sub New(fileSystem As IAmAFileSystem)
            MyBase.New(fileSystem)
        End Sub
    End Class

    <Fact>
    Public Sub LogStartsWithTheUnitWarningAndThenTheColumnHeader()
        Dim fileSystem As New MemoryFileSystem()

        ' An empty measurement is logged, because only the first two lines of the log are checked.
        Call New Logger(fileSystem).LogMeasurement(New SingleMeasurement())

        ' Splitting on both CRLF and LF keeps the check independent of the line ending the logger
        ' writes. CRLF is listed first so that it is matched whole, and no stray carriage return
        ' stays on a line.
        Dim lines = fileSystem.Text.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.None)
        ' The resource is trimmed at its end because any trailing whitespace, such as its own line
        ' break, does not survive the split.
        Assert.Equal(ViewModelResources.AutoExportedMeasurementsUnitWarning.TrimEnd(), lines(0))
        ' The header begins with the measurement ID label followed by the current culture's list
        ' separator, for example "," under en-US and ";" under de-DE.
        Assert.StartsWith(StandardItemTypes.MeasurementId.LabelResource.Label & Thread.CurrentThread.CurrentCulture.TextInfo.ListSeparator, lines(1))
    End Sub

End Class
