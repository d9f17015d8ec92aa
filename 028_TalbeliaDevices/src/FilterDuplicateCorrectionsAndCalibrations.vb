' Reduces calibration or correction headers to one per distinct Fingerprint, keeping the one with
' the latest IssueDate. Results follow the order in which each fingerprint first appears in the
' input.
Imports Talbelia.Devices.AccuGold.Definitions

Class FilterDuplicateCorrectionsAndCalibrations
    Public Shared Function Filter(Of T As IMultisensorCalibrationAndCorrectionHeaderBase)(inputItems As IEnumerable(Of T)) As IEnumerable(Of T)
        Dim filteredItems As New List(Of T)
        Dim fingerprints = inputItems.Select(Function(item) item.Fingerprint).Distinct()
        For Each fingerprint In fingerprints
            Dim mostRecentItem = GetMostRecentItemByFingerprint(inputItems.ToArray(), fingerprint)
            filteredItems.Add(mostRecentItem)
        Next

        Return filteredItems
    End Function

    Private Shared Function GetMostRecentItemByFingerprint(Of T As IMultisensorCalibrationAndCorrectionHeaderBase)(inputItems As IEnumerable(Of T), fingerprint As String) As T
        ' OrderByDescending is a stable sort, so among items sharing the latest IssueDate, the
        ' earliest in input order wins.
        Return inputItems.Select(Function(item) item).
            Where(Function(item) item.Fingerprint = fingerprint).
            OrderByDescending(Function(item) item.IssueDate).
            Take(1).
            First()
    End Function
End Class
