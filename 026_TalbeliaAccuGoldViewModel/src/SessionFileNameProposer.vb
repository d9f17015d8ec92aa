' Proposes a file name for a measurement session. A name that is already set is returned
' unchanged. An empty name or "New" becomes the current date plus a measurement count.
Imports Obdedex.MeasurementFramework.Session

Public Class SessionFileNameProposer

    Public Shared Function GetNewFileName(ByVal session As MeasurementSession) As String

        Dim fileName As String = session.FileName

        If String.IsNullOrEmpty(session.FileName) OrElse session.FileName = "New" Then

            Dim meanings As Integer = session.Measurements.Items.Count

            Dim measurementsTxt As String = ""

            If meanings = 0 Then
                measurementsTxt = "Empty"
            End If

            If meanings = 1 Then
                measurementsTxt = "1 Measurement"
            End If

            If meanings > 1 Then
                measurementsTxt = meanings & " Measurements"
            End If


            ' For example, three measurements give the date, an underscore and "3 Measurements";
            ' no measurements give the date followed by "_Empty".
            fileName = Date.Now.ToString("yyyy-MM-dd_") & measurementsTxt

        End If

        Return fileName
    End Function

End Class
