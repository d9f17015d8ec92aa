' Turns payload licenses into multisensor calibration and correction headers, then selects the
' headers that apply to a given sensor and digitizer. Convert keeps only licenses whose payload
' type is one of the two supported names. It deserializes each XML payload into a header, writes
' that header's text back onto the license, and drops payloads that fail. Filter is called later
' with the converted headers: corrections pass regardless of serial, while calibrations must match
' both serials (wildcards allowed), and both groups then go through the duplicate filter. Legacy
' voltage calibrations pass through an injectable fixer during conversion.
Imports System.Xml.Linq
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Public Class MultisensorLicenseConverter

    Private Shared ReadOnly Log As New Logger("Talbelia.Devices.MultisensorLicenseConverter")
    ''' <summary>
    ''' An asterisk in a license serial means any device serial that starts with the characters
    ''' before the first asterisk matches.
    ''' </summary>
    Private Const WildcardChar As String = "*"
    ''' <summary>
    ''' Payload root names in the "{namespace}local" form that XName.ToString produces; Convert
    ''' keeps and decodes only these two types.
    ''' </summary>
    Private Const MultisensorCorrectionVersion2 = "{https://s.Talbelia.com/AccuGold.Calibration.Correction/2.0/}MultisensorCorrectionFactors"
    Private Const VoltageCalibrationVersion1 = "{Talbelia.Devices}KVStackCalibrationDTO"

    ''' <summary>
    ''' Applied to each deserialized legacy voltage calibration before it is returned.
    ''' </summary>
    Private ReadOnly _legacyCalibrationFixer As IFixLegacyCalibrations

    ''' <summary>
    ''' Production path with the default fixer; the Friend overload lets code in this assembly
    ''' supply another IFixLegacyCalibrations.
    ''' </summary>
    Public Sub New()
        Me.New(New LegacyCalibrationFixer)
    End Sub

    Friend Sub New(legacyCalibrationFixer As IFixLegacyCalibrations)
        _legacyCalibrationFixer = legacyCalibrationFixer
    End Sub

    ''' <summary>
    ''' Null throws at once; an empty or unsupported set of licenses yields an empty array rather
    ''' than Nothing. Licenses whose payload fails to deserialize are left out of the result.
    ''' </summary>
    Public Function Convert(licenses As IEnumerable(Of PayloadLicense)) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)
        If licenses Is Nothing Then
            Throw New ArgumentNullException(NameOf(licenses), $"{NameOf(licenses)} is nothing.")
        End If
        Dim filteredXmlLicenses = FilterByLicenseTypes(licenses)
        Dim result = ConvertToCalibrationHeaders(filteredXmlLicenses)
        Return result
    End Function

    Private Function ConvertToCalibrationHeaders(filteredXmlLicenses As IEnumerable(Of PayloadLicense)) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)
        ' Count enumerates the filtered sequence once here, and the conversion enumerates it
        ' again.
        If filteredXmlLicenses.Count = 0 Then
            Log.Trace("Exit: no fitting license types")
            Return New IMultisensorCalibrationAndCorrectionHeaderBase() {}
        End If
        Dim result = ConvertPayloadLicensesToMultisensorCalibrationHeaders(filteredXmlLicenses)
        Return result
    End Function

    Private Shared Function FilterByLicenseTypes(licenses As IEnumerable(Of PayloadLicense)) As IEnumerable(Of PayloadLicense)
        ' The Select Case in ConvertPayloadLicenseToMultisensorCalibrationHeader must stay in step
        ' with this list; a type added here but not there is logged as unknown and dropped.
        Dim licensesTypes As New List(Of String) From {MultisensorCorrectionVersion2, VoltageCalibrationVersion1}
        Dim res = LicenseTypeFilter.Filter(licenses, licensesTypes)
        Return res
    End Function

    ''' <summary>
    ''' Corrections are returned whatever serials are given, calibrations only when both their
    ''' digitizer and sensor serials match, and corrections come first in the result. A null or
    ''' empty serial returns an empty array, so not even corrections come back.
    ''' </summary>
    Public Function Filter(calibrationsAndCorrections As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase), sensorSerial As String, digitizerSerial As String) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        If String.IsNullOrEmpty(sensorSerial) OrElse String.IsNullOrEmpty(digitizerSerial) Then
            Log.Warn("sensorSerial ore digitizerSerial is empty.")
            Return New IMultisensorCalibrationAndCorrectionHeaderBase() {}
        End If

        Dim result As New List(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        Dim correctionsList = GetCorrections(calibrationsAndCorrections)
        result.AddRange(correctionsList)
        Dim calibrationsList = GetFilteredCalibrations(calibrationsAndCorrections, sensorSerial, digitizerSerial)
        result.AddRange(calibrationsList)

        Return result
    End Function

    Private Shared Function GetFilteredCalibrations(calibrationsAndCorrections As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase), sensorSerial As String, digitizerSerial As String) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)
        ' Digitizer serial is checked before sensor serial; items that do not implement
        ' IMultisensorCalibrationAndCorrectionHeaderVersion1Base are dropped by the first pass.
        Dim filteredByDigitizerList = FilterBySerial(calibrationsAndCorrections, Function(c) c.DigitizerSerial, digitizerSerial)
        Dim filteredBySensorList = FilterBySerial(filteredByDigitizerList, Function(c) c.SensorSerial, sensorSerial)
        ' Duplicates are removed only after both serial passes, so items for other devices take no
        ' part in choosing among duplicates.
        Dim filteredDoublesList = FilterDoublesByIssueDate(filteredBySensorList)
        Return filteredDoublesList
    End Function

    Private Shared Function GetCorrections(calibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)
        ' Checks the interfaces of the runtime type, so any class implementing
        ' IMultisensorCorrectionBase counts as a correction whatever its declared type.
        Dim correctionsList = calibrations.Where(Function(p) p.GetType().GetInterfaces().Contains(GetType(IMultisensorCorrectionBase)))
        Return FilterDoublesByIssueDate(correctionsList)
    End Function

    Private Function ConvertPayloadLicensesToMultisensorCalibrationHeaders(filteredXmlLicenses As IEnumerable(Of PayloadLicense)) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        Dim result As New List(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        For Each license In filteredXmlLicenses
            Dim payload = license.XmlPayload
            Dim calibration = ConvertPayloadLicenseToMultisensorCalibrationHeader(payload)
            If calibration IsNot Nothing Then
                ' Each successfully converted license gets the header's text as its extra
                ' description; failed licenses are left unchanged.
                license.AdditionalDescriptionCallback = calibration.ToString()
                result.Add(calibration)
            End If
        Next

        Return result
    End Function

    Private Function ConvertPayloadLicenseToMultisensorCalibrationHeader(licensePayload As XElement) As IMultisensorCalibrationAndCorrectionHeaderBase

        Dim result As IMultisensorCalibrationAndCorrectionHeaderBase = Nothing

        Try
            ' XName.ToString gives "{namespace}local" for namespaced elements, which is the form
            ' the constants are written in.
            Dim type = licensePayload.Name.ToString()

            Select Case type
                Case MultisensorCorrectionVersion2
                    result = SerializerHelper.FromXml(Of MultisensorCorrectionVersion2)(licensePayload)
                Case VoltageCalibrationVersion1
                    Dim oldCalibration = SerializerHelper.FromXml(Of KVStackCalibrationDTO)(licensePayload)
                    ' Callers receive the legacy DTO only after the fixer has run on it.
                    _legacyCalibrationFixer.Fix(oldCalibration)
                    result = oldCalibration
                Case Else
                    Log.Error("Unknown license type! {0}", type)
            End Select
        Catch ex As Exception
            ' Any deserialization or fixer exception is logged and Nothing returned, so one bad
            ' license does not stop conversion of the rest.
            Log.Error("Exception during license deserialization.", ex)
        End Try

        Return result

    End Function

    Private Shared Function FilterBySerial(calibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase), serialfunc As Func(Of IMultisensorCalibrationAndCorrectionHeaderVersion1Base, String), serial As String) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        Dim result As New List(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        For Each calibration In calibrations
            AddIfSerialsMatch(serialfunc, serial, result, calibration)
        Next

        Return result

    End Function

    Private Shared Sub AddIfSerialsMatch(serialfunc As Func(Of IMultisensorCalibrationAndCorrectionHeaderVersion1Base, String), serial As String, items As List(Of IMultisensorCalibrationAndCorrectionHeaderBase), item As IMultisensorCalibrationAndCorrectionHeaderBase)

        ' Items without the version 1 header interface carry no serials and are skipped, not
        ' matched.
        Dim v1 = TryCast(item, IMultisensorCalibrationAndCorrectionHeaderVersion1Base)
        If v1 Is Nothing Then
            Return
        End If

        If SerialsMatch(serialfunc.Invoke(v1), serial) Then
            items.Add(v1)
        End If
    End Sub

    ''' <summary>
    ''' Exact equality matches first. Otherwise the license text before the first asterisk must
    ''' equal the start of the device serial. For license "AB12*" the cut is at 4, device "AB12345"
    ''' gives "AB12", and the license without asterisks is "AB12", so they match. Device "AB1" is
    ''' shorter than 4 and fails.
    ''' </summary>
    Private Shared Function SerialsMatch(licenseSerial As String, deviceSerial As String) As Boolean
        If licenseSerial = deviceSerial Then
            Log.Trace("Exit: Match!")
            Return True
        End If

        If licenseSerial.Contains(WildcardChar) = False Then
            Log.Trace("Exit: No wildcard - no match")
            Return False
        End If

        Dim cutPosition = licenseSerial.IndexOf(WildcardChar, StringComparison.Ordinal)
        If deviceSerial.Length < cutPosition Then
            Log.Trace("Exit: Serial shorter then wildcard")
            Return False
        End If

        Dim compareString = deviceSerial.Substring(0, cutPosition)
        Dim licenseString = licenseSerial.Replace(WildcardChar, "")

        Return compareString = licenseString
    End Function

    ''' <summary>
    ''' Splits the input into KVStackCalibrationDTO items and IMultisensorCorrectionBase items and
    ''' passes each group separately through the duplicate filter. It returns voltage calibrations
    ''' followed by corrections; items of any other type are dropped.
    ''' </summary>
    Private Shared Function FilterDoublesByIssueDate(calibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)
        Dim result As New List(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        'KV Calibration
        Dim kvCalibrations = GetItemsByType(Of KVStackCalibrationDTO)(calibrations.ToArray())
        kvCalibrations = FilterDuplicateCorrectionsAndCalibrations.Filter(Of IMultisensorCalibrationAndCorrectionHeaderBase)(kvCalibrations)
        result.AddRange(kvCalibrations)

        'Correction Calibration
        Dim correctionCalibrations = GetItemsByType(Of IMultisensorCorrectionBase)(calibrations.ToArray())
        correctionCalibrations = FilterDuplicateCorrectionsAndCalibrations.Filter(Of IMultisensorCalibrationAndCorrectionHeaderBase)(correctionCalibrations)
        result.AddRange(correctionCalibrations)

        Return result
    End Function

    Private Shared Function GetItemsByType(Of T)(calibrations As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)) As IEnumerable(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        Dim result As New List(Of IMultisensorCalibrationAndCorrectionHeaderBase)

        For Each c In calibrations

            ' TypeOf with the generic parameter tests the runtime type, so implementing classes
            ' and derived classes both match.
            If TypeOf c Is T Then
                result.Add(c)
            End If
        Next

        Return result

    End Function

End Class
