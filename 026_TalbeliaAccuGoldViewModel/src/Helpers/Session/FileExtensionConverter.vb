' Maps older session file extensions to the current ".agold3" extension. Only the trailing suffix
' is replaced, and any other name passes through unchanged.
Namespace Helpers.Session
    Friend Class FileExtensionConverter
        Private Const AccuGold3SessionFileExtension As String = ".agold3"
        Private Const YukonSessionFileExtension As String = ".agx"
        Private Const LegacyAccuGoldSessionFileExtension As String = ".agold"

        Friend Shared Function ConvertWhenYukonOrLegacySession(fileName As String) As String
            fileName = ConvertWhenYukonSession(fileName)
            ' A name matches at most one rule, since a converted ".agx" name ends in ".agold3",
            ' which does not end in ".agold".
            fileName = ConvertWhenLegacySession(fileName)
            Return fileName
        End Function

        Friend Shared Function ConvertWhenYukonSession(fileName As String) As String
            If fileName.EndsWith(YukonSessionFileExtension, StringComparison.OrdinalIgnoreCase) Then
                ' Example: "run.AGX" becomes "run.agold3", because this check ignores case.
                fileName = fileName.Substring(0, fileName.Length - YukonSessionFileExtension.Length) & AccuGold3SessionFileExtension
            End If
            Return fileName
        End Function

        Friend Shared Function ConvertWhenLegacySession(fileName As String) As String
            ' This overload compares case-sensitively and culture-sensitively, so "run.AGOLD" is
            ' left unchanged.
            If fileName.EndsWith(LegacyAccuGoldSessionFileExtension) Then
                fileName = fileName.Substring(0, fileName.Length - LegacyAccuGoldSessionFileExtension.Length) & AccuGold3SessionFileExtension
            End If
            Return fileName
        End Function
    End Class
End Namespace
