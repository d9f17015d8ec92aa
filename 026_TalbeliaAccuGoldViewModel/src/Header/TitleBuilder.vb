' Formats header titles. The measurement overload puts the measurement's hierarchical index, or an
' empty string for Nothing, into a localized format. The session overload gives "Session " plus
' the file name without folder or extension; for example, "run1.dat" becomes "Session run1". A
' null session or empty file name leaves just "Session ".
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports System.IO

Namespace Header


    Public NotInheritable Class TitleBuilder
        ''' <summary>
        ''' The private constructor prevents instances, so only the shared functions are used.
        ''' </summary>
        Private Sub New()

        End Sub

        Public Shared Function BuildTitle(ByVal measurement As SingleMeasurement)
            Dim titleString As String = String.Empty
            If measurement IsNot Nothing Then
                titleString = New MeasurementItemCollectionToHierarchicalIndexConverter().Convert(measurement.MeasurementItemCollection, Nothing, Nothing, Nothing)
            End If
            Return String.Format(My.Resources.ViewModelResources.MeasurementHeader_Title, titleString)
        End Function

        Public Shared Function BuildTitle(ByVal session As MeasurementSession)
            Dim sessionTitle As String = String.Empty
            If session IsNot Nothing Then
                Dim fileName = session.FileName
                If Not String.IsNullOrEmpty(fileName) Then
                    sessionTitle = Path.GetFileNameWithoutExtension(New FileInfo(fileName).Name)
                End If
            End If
            Return String.Format("Session {0}", sessionTitle)
        End Function
    End Class

End Namespace
