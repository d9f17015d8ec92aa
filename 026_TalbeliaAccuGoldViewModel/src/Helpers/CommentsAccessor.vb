Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer

Namespace Helpers
''' <summary>
''' Storages the user comment in the <see cref="TripleManagement.CommentTriple" /> of measurements.
''' </summary>
Public NotInheritable Class CommentsAccessor

    ''' <summary>
    ''' Only shared members exist; the private constructor keeps instances from being created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Write the given comment to the measurement or removes it, if no comment is given.
    ''' </summary>
    ''' <param name="measurement">The measurement.</param>
    ''' <param name="comment">The comment or null to remove any comment from the measurement.</param>
    Public Shared Sub WriteCommentToMeasurement(measurement As SingleMeasurement, comment As String)
        If measurement Is Nothing Then Return

        Dim formerComment = TryGetCommentFromMeasurement(measurement)

        ' In Visual Basic, Nothing compares equal to an empty string. So a null comment on a
        ' measurement without a comment writes nothing, and an unchanged text is not written
        ' again.
        If Not comment = formerComment Then
            Dim wrapper = New MeasurementWrapper(measurement)
            wrapper.SetUserComment(comment)
        End If
    End Sub

    ''' <summary>
    ''' Get the comment of a measurement, if it has comment, or empty string if it has no comment.
    ''' </summary>
    ''' <param name="measurement">The measurement containing the comment.</param>
    ''' <returns>The comment stored in the measurmenent or empty string if no comment triple accessible</returns>
    Public Shared Function TryGetCommentFromMeasurement(measurement As SingleMeasurement) As String
        ' A null measurement also yields an empty string here.
        If Not MeasurementHasComment(measurement) Then Return String.Empty

        ' Contains was checked above, so First finds an item. A result that is not a ValueOfString
        ' makes DirectCast throw InvalidCastException.
        Return DirectCast(measurement.MeasurementItemCollection.Items(ItemTypes.UserComment).First().Result, Obdedex.MeasurementFramework.Values.ValueOfString).Data
    End Function

    ''' <summary>
    ''' Determines whether the comment of the given measurement has a triple.
    ''' </summary>
    ''' <param name="measurement">The measurement.</param>
    ''' <returns>
    ''' True if the measurement has a <see cref="TripleManagement.CommentTriple" /> otherwise false.
    ''' </returns>
    Private Shared Function MeasurementHasComment(measurement As SingleMeasurement) As Boolean
        Dim result = False
        If measurement IsNot Nothing Then
            result = measurement.MeasurementItemCollection.Contains(ItemTypes.UserComment)
        End If
        Return result
    End Function
End Class
End Namespace
