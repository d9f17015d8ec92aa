' Proposes a file name for saving a session. An existing name is kept, while a missing name or the
' literal "New" is replaced by today's date and a measurement count.
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.Journal

Namespace Helpers.Session
Public NotInheritable Class SessionFileNameProposer

    Private Sub New()
    End Sub

    Public Shared Function GetNewFileName(session As SessionMetaInfo) As String
        Return GetNameBasedOnMeasurementCount(session.Title, session.MeasurementCount)
    End Function

    Public Shared Function GetNewFileName(session As MeasurementSession) As String
        Dim fileName As String
        ' This is an exact type match: only a JournalSession itself uses its title, and any other
        ' type, subclasses of JournalSession included, uses FileName.
        If session.[GetType]() Is GetType(JournalSession) Then
            fileName = session.Title
        Else
            fileName = session.FileName
        End If
        Return GetNameBasedOnMeasurementCount(fileName, session.Measurements.Items.Count)
    End Function
    Private Shared Function GetNameBasedOnMeasurementCount(proposedFileName As String, measurementCount As Integer) As String
        If String.IsNullOrEmpty(proposedFileName) OrElse proposedFileName = "New" Then
            Dim metCountString As String = ""
            If measurementCount = 0 Then
                metCountString = "Empty"
            End If
            If measurementCount = 1 Then
                metCountString = "1 Measurement"
            End If
            If measurementCount > 1 Then
                ' Three measurements give the current date as yyyy-MM-dd_ followed by "3
                ' Measurements"; a negative count matches no branch and leaves only the date part.
                metCountString = measurementCount & " Measurements"
            End If

            proposedFileName = DateTime.Now.ToString("yyyy-MM-dd_") & metCountString
        End If
        Return proposedFileName
    End Function
End Class
End Namespace
