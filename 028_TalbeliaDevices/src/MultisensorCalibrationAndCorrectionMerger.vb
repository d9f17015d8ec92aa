' Combines calibration headers from a sensor and from a license, then turns headers into
' selectable calibration/correction entries. MergeBasedOnModality builds the combined header list,
' which MergeAndSubstitue can take as input. MergeAndSubstitue splits the headers into kV-stack
' calibrations and corrections and deduplicates the corrections. For each calibration it then adds
' a base entry followed by one entry per matching correction. The shared Log is used only for
' diagnostics.
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions

Public NotInheritable Class MultisensorCalibrationAndCorrectionMerger
    Private Shared ReadOnly Log As New Logger("Talbelia.Devices.MultisensorCalibrationAndCorrectionMerger")

    Private Sub New()
    End Sub

    ''' <summary>
    ''' All sensor headers come first; license headers are appended by modality. For example, sensor
    ''' {XRay} with license {XRay, None, FlatPanel} yields sensor XRay, license XRay, license
    ''' FlatPanel. The license None header is dropped because no sensor header is None.
    ''' </summary>
    Public Shared Function MergeBasedOnModality(sensorCalibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase), licenseCalibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)
        If sensorCalibrations Is Nothing Then
            Throw New ArgumentNullException(NameOf(sensorCalibrations))
        End If
        If licenseCalibrations Is Nothing Then
            Throw New ArgumentNullException(NameOf(licenseCalibrations))
        End If

        Dim calibrations As New List(Of IMultisensorCalibrationAndCorrectionHeaderBase)
        calibrations.AddRange(sensorCalibrations)

        ' With an empty sensor list, every license header is used, whatever its modality.
        If Not sensorCalibrations.Any Then
            calibrations.AddRange(licenseCalibrations)
        Else
            ' License None and XRay headers are added only when the sensor already has a header of
            ' that modality; license headers of any modality other than these and FlatPanel are
            ' not added.
            If sensorCalibrations.Any(Function(x) x.Modality = Modality.None) Then
                calibrations.AddRange(licenseCalibrations.Where(Function(x) x.Modality = Modality.None))
            End If

            If sensorCalibrations.Any(Function(x) x.Modality = Modality.XRay) Then
                calibrations.AddRange(licenseCalibrations.Where(Function(x) x.Modality = Modality.XRay))
            End If

            ' This test looks at the license list itself, so license FlatPanel headers are added
            ' whenever present, regardless of the sensor headers.
            If licenseCalibrations.Any(Function(x) x.Modality = Modality.FlatPanel) Then
                calibrations.AddRange(licenseCalibrations.Where(Function(x) x.Modality = Modality.FlatPanel))
            End If
        End If

        Return calibrations
    End Function

    Public Shared Function MergeAndSubstitue(calibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)) As IEnumerable(Of MultisensorCalibrationAndCorrection)
        If calibrations Is Nothing Then
            Throw New ArgumentNullException(NameOf(calibrations))
        End If

        Dim items As New List(Of MultisensorCalibrationAndCorrection)

        ' A header implementing both interfaces ends up in both lists.
        Dim kvStackCalibrations = FilterByType(Of IKVStackCalibration)(calibrations)
        Dim corrections = FilterByType(Of IMultisensorCorrectionBase)(calibrations)
        ' Deduplication runs once over the whole correction set, so every calibration is matched
        ' against the same filtered corrections.
        corrections = FilterDuplicateCorrectionsAndCalibrations.Filter(corrections)

        Log.Info("{0} calibrations and {1} (filtered/deduplicated) corrections available.", kvStackCalibrations.Count, corrections.Count)

        ' Output follows calibration order: each calibration's base entry, if added, comes
        ' directly before its correction entries.
        For Each calibration In kvStackCalibrations
            AddCalibrationAndCorrections(items, calibration, corrections)
        Next
        Return items
    End Function

    ''' <summary>
    ''' Keeps input order, casting each header that is of type T and skipping the rest.
    ''' </summary>
    Private Shared Function FilterByType(Of T)(calibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)) As IEnumerable(Of T)
        Dim filteredList As New List(Of T)
        For Each calibration In calibrations
            If TypeOf calibration Is T Then
                filteredList.Add(DirectCast(calibration, T))
            End If
        Next
        Return filteredList
    End Function

    Private Shared Sub AddCalibrationAndCorrections(items As List(Of MultisensorCalibrationAndCorrection), calibration As IKVStackCalibration, correctionList As IEnumerable(Of IMultisensorCorrectionBase))
        Dim matchingCorrections = FindMatchingCorrections(calibration, correctionList)

        Log.Debug("{0} matching corrections for calibration '{1} - {2}' found.", matchingCorrections.Count, calibration.Fingerprint, calibration.Guid)

        ' A hidden or shadowed calibration still gets its matching corrections added below; only
        ' the uncorrected base entry is left out.
        If Not calibration.IsHidden AndAlso Not OneCorrectionShadowsCalibration(calibration, matchingCorrections) Then
            Log.Info("Base Calibration '{0} - {1}' was added.", calibration.Fingerprint, calibration.Guid)
            AddBaseCalibration(items, calibration)
        Else
            Log.Debug("Calibration '{0} - {1}' is hidden or a correction shadows the calibration. Will not be added to list.", calibration.Fingerprint, calibration.Guid)
        End If

        MergeCorrectionsToCalibrations(items, calibration, matchingCorrections)
    End Sub

    ''' <summary>
    ''' A correction shadows the calibration when name, group name, modality, anode and filter
    ''' material all equal the calibration's; the first such correction ends the search.
    ''' </summary>
    Private Shared Function OneCorrectionShadowsCalibration(calibration As IKVStackCalibration, matchingCorrections As IEnumerable(Of IMultisensorCorrectionBase)) As Boolean
        For Each correction In matchingCorrections
            If correction.Name = calibration.Name AndAlso correction.GroupName = calibration.GroupName AndAlso correction.Modality = calibration.Modality AndAlso correction.AnodeMaterial = calibration.AnodeMaterial AndAlso correction.FilterMaterial = calibration.FilterMaterial Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Shared Function FindMatchingCorrections(calibration As IKVStackCalibration, correctionList As IEnumerable(Of IMultisensorCorrectionBase)) As IEnumerable(Of IMultisensorCorrectionBase)
        Dim matchingCorrections As New List(Of IMultisensorCorrectionBase)
        For Each correction In correctionList
            If correction.MatchesCalibration(calibration) Then
                matchingCorrections.Add(correction)
            End If
        Next
        Return matchingCorrections
    End Function

    Private Shared Sub AddBaseCalibration(items As List(Of MultisensorCalibrationAndCorrection), calibration As IKVStackCalibration)
        items.Add(New MultisensorCalibrationAndCorrection(calibration))
    End Sub

    ''' <summary>
    ''' Each matching correction yields its own entry pairing it with the calibration, in the order
    ''' of the matching list.
    ''' </summary>
    Private Shared Sub MergeCorrectionsToCalibrations(items As List(Of MultisensorCalibrationAndCorrection), calibration As IKVStackCalibration, matchingCorrections As IEnumerable(Of IMultisensorCorrectionBase))
        For Each correction In matchingCorrections
            Dim result As New MultisensorCalibrationAndCorrection(calibration, correction)
            Log.Info("Adding correction {0} (ID {1}) to calibration {2} - {3}.", result.LabelWithGroup, result.Identifier, calibration.Fingerprint, calibration.Guid)
            items.Add(result)
        Next
    End Sub
End Class
